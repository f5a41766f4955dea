Partial Class Frmoffense
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtOtherStudents = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtOffenceAdditionalInfo = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtOffenceName = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.chkNoSugestion = New System.Windows.Forms.CheckBox()
        Me.chkSug1 = New System.Windows.Forms.CheckBox()
        Me.chkSug2 = New System.Windows.Forms.CheckBox()
        Me.chkSug3 = New System.Windows.Forms.CheckBox()
        Me.dgvStudents = New System.Windows.Forms.DataGridView()
        Me.cmdEnableEditing = New System.Windows.Forms.Button()
        Me.chkSug4 = New System.Windows.Forms.CheckBox()
        Me.chkSug5 = New System.Windows.Forms.CheckBox()
        Me.txtOtherSugestion = New System.Windows.Forms.TextBox()
        Me.cmdTempSave = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.llblOtherStudents = New System.Windows.Forms.LinkLabel()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.cmdPunish = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.gbSugestions = New System.Windows.Forms.GroupBox()
        Me.chkNotInc = New System.Windows.Forms.CheckBox()
        Me.txtOffenceDetails = New System.Windows.Forms.TextBox()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.pnlPunishment = New System.Windows.Forms.Panel()
        Me.rtbContactDetails = New System.Windows.Forms.RichTextBox()
        Me.llblOffence_Assign = New System.Windows.Forms.LinkLabel()
        Me.cmdPun_PunishmentHistory = New System.Windows.Forms.Button()
        Me.lblPun_TeacherBD = New System.Windows.Forms.Label()
        Me.cmdPun_EnableEditing = New System.Windows.Forms.Button()
        Me.dtPun_ContactTime = New System.Windows.Forms.DateTimePicker()
        Me.dtPun_ContactDate = New System.Windows.Forms.DateTimePicker()
        Me.cbPun_ContactMeans = New System.Windows.Forms.ComboBox()
        Me.chkContactParents = New System.Windows.Forms.CheckBox()
        Me.chklbPunishment = New System.Windows.Forms.CheckedListBox()
        Me.txtPun_Other = New System.Windows.Forms.TextBox()
        Me.cbPun_SusPar = New System.Windows.Forms.ComboBox()
        Me.cbPun_PerDay = New System.Windows.Forms.ComboBox()
        Me.cbPun_No = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdPun_Save = New System.Windows.Forms.Button()
        Me.cmdPun_TempSave = New System.Windows.Forms.Button()
        Me.cbPun_Students = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtPun_Comments = New System.Windows.Forms.TextBox()
        Me.dtOfDate = New System.Windows.Forms.DateTimePicker()
        Me.cbOfLocation = New System.Windows.Forms.ComboBox()
        Me.dtOfTime = New System.Windows.Forms.DateTimePicker()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblTeacher = New System.Windows.Forms.Label()
        CType(Me.dgvStudents, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbSugestions.SuspendLayout()
        Me.pnlPunishment.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtOtherStudents
        '
        Me.txtOtherStudents.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOtherStudents.Location = New System.Drawing.Point(183, 39)
        Me.txtOtherStudents.Multiline = True
        Me.txtOtherStudents.Name = "txtOtherStudents"
        Me.txtOtherStudents.ReadOnly = True
        Me.txtOtherStudents.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtOtherStudents.Size = New System.Drawing.Size(728, 60)
        Me.txtOtherStudents.TabIndex = 73
        Me.txtOtherStudents.Visible = False
        '
        'Label14
        '
        Me.Label14.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label14.Location = New System.Drawing.Point(358, 13)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(211, 26)
        Me.Label14.TabIndex = 72
        Me.Label14.Text = "Δελτίο Καταγγελίας"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(15, 42)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(162, 20)
        Me.Label12.TabIndex = 71
        Me.Label12.Text = "Στοιχεία Μαθητή(ών):"
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label7.Location = New System.Drawing.Point(10, 376)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(336, 52)
        Me.Label7.TabIndex = 70
        Me.Label7.Text = "*Οι επιπρόσθετες πληροφορίες δεν αποτελούν μέρος της επίσημης καταγγελίας και δεν" & _
    " μπορούν να χρησιμοποιηθούν από τη διεύθυνση για την επιβολή παιδαγωγικού μέτρο" & _
    "υ."
        '
        'txtOffenceAdditionalInfo
        '
        Me.txtOffenceAdditionalInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOffenceAdditionalInfo.Location = New System.Drawing.Point(10, 431)
        Me.txtOffenceAdditionalInfo.Multiline = True
        Me.txtOffenceAdditionalInfo.Name = "txtOffenceAdditionalInfo"
        Me.txtOffenceAdditionalInfo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtOffenceAdditionalInfo.Size = New System.Drawing.Size(333, 175)
        Me.txtOffenceAdditionalInfo.TabIndex = 69
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 356)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(216, 20)
        Me.Label6.TabIndex = 68
        Me.Label6.Text = "Επιπρόσθετες Πληροφορίες."
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 246)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(110, 20)
        Me.Label4.TabIndex = 67
        Me.Label4.Text = "Λεπτομέρειες"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 190)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(93, 20)
        Me.Label2.TabIndex = 66
        Me.Label2.Text = "Παράπτωμα"
        '
        'txtOffenceName
        '
        Me.txtOffenceName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOffenceName.Location = New System.Drawing.Point(14, 213)
        Me.txtOffenceName.Name = "txtOffenceName"
        Me.txtOffenceName.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtOffenceName.Size = New System.Drawing.Size(897, 26)
        Me.txtOffenceName.TabIndex = 64
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label10.Location = New System.Drawing.Point(6, 22)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(552, 35)
        Me.Label10.TabIndex = 36
        Me.Label10.Text = "*Η διεύθυνση δεν δεσμεύεται να ακολουθήσει τις εισηγήσεις σας. Το παιδαγωγικό μέτ" & _
    "ρο που θα επιβληθεί είναι στην κρίση της διεύθυνσης."
        '
        'chkNoSugestion
        '
        Me.chkNoSugestion.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkNoSugestion.AutoSize = True
        Me.chkNoSugestion.Checked = True
        Me.chkNoSugestion.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNoSugestion.Location = New System.Drawing.Point(14, 60)
        Me.chkNoSugestion.Name = "chkNoSugestion"
        Me.chkNoSugestion.Size = New System.Drawing.Size(137, 24)
        Me.chkNoSugestion.TabIndex = 15
        Me.chkNoSugestion.Text = "Καμία εισήγηση"
        Me.chkNoSugestion.UseVisualStyleBackColor = True
        '
        'chkSug1
        '
        Me.chkSug1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSug1.AutoSize = True
        Me.chkSug1.Location = New System.Drawing.Point(14, 87)
        Me.chkSug1.Name = "chkSug1"
        Me.chkSug1.Size = New System.Drawing.Size(282, 24)
        Me.chkSug1.TabIndex = 14
        Me.chkSug1.Text = "Παρακαλώ όπως επιβληθεί αποβολή"
        Me.chkSug1.UseVisualStyleBackColor = True
        '
        'chkSug2
        '
        Me.chkSug2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSug2.AutoSize = True
        Me.chkSug2.Location = New System.Drawing.Point(14, 115)
        Me.chkSug2.Name = "chkSug2"
        Me.chkSug2.Size = New System.Drawing.Size(418, 24)
        Me.chkSug2.TabIndex = 16
        Me.chkSug2.Text = "Παρακαλώ όπως επιβληθεί αυστηρό παιδαγωγικό μέτρο"
        Me.chkSug2.UseVisualStyleBackColor = True
        '
        'chkSug3
        '
        Me.chkSug3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSug3.AutoSize = True
        Me.chkSug3.Location = New System.Drawing.Point(14, 141)
        Me.chkSug3.Name = "chkSug3"
        Me.chkSug3.Size = New System.Drawing.Size(469, 24)
        Me.chkSug3.TabIndex = 17
        Me.chkSug3.Text = "Παρακαλώ όπως γίνει παρατήρηση (να μην επιβληθεί αποβολή)"
        Me.chkSug3.UseVisualStyleBackColor = True
        '
        'dgvStudents
        '
        Me.dgvStudents.AllowUserToAddRows = False
        Me.dgvStudents.AllowUserToDeleteRows = False
        Me.dgvStudents.AllowUserToOrderColumns = True
        Me.dgvStudents.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvStudents.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStudents.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvStudents.Location = New System.Drawing.Point(183, 39)
        Me.dgvStudents.Name = "dgvStudents"
        Me.dgvStudents.Size = New System.Drawing.Size(728, 134)
        Me.dgvStudents.TabIndex = 79
        '
        'cmdEnableEditing
        '
        Me.cmdEnableEditing.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdEnableEditing.Location = New System.Drawing.Point(232, 630)
        Me.cmdEnableEditing.Name = "cmdEnableEditing"
        Me.cmdEnableEditing.Size = New System.Drawing.Size(129, 50)
        Me.cmdEnableEditing.TabIndex = 83
        Me.cmdEnableEditing.Text = "Ενεργοποίηση Επεξεργασίας"
        Me.cmdEnableEditing.UseVisualStyleBackColor = True
        '
        'chkSug4
        '
        Me.chkSug4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSug4.AutoSize = True
        Me.chkSug4.Location = New System.Drawing.Point(14, 168)
        Me.chkSug4.Name = "chkSug4"
        Me.chkSug4.Size = New System.Drawing.Size(536, 24)
        Me.chkSug4.TabIndex = 18
        Me.chkSug4.Text = "Παρακαλώ όπως γίνει αυστηρή παρατήρηση (να μην επιβληθεί αποβολή)"
        Me.chkSug4.UseVisualStyleBackColor = True
        '
        'chkSug5
        '
        Me.chkSug5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSug5.AutoSize = True
        Me.chkSug5.Location = New System.Drawing.Point(14, 195)
        Me.chkSug5.Name = "chkSug5"
        Me.chkSug5.Size = New System.Drawing.Size(384, 24)
        Me.chkSug5.TabIndex = 19
        Me.chkSug5.Text = "Παρακαλώ όπως ενημερωθούν οι γονείς/κηδεμόνες"
        Me.chkSug5.UseVisualStyleBackColor = True
        '
        'txtOtherSugestion
        '
        Me.txtOtherSugestion.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOtherSugestion.Enabled = False
        Me.txtOtherSugestion.Location = New System.Drawing.Point(154, 220)
        Me.txtOtherSugestion.Name = "txtOtherSugestion"
        Me.txtOtherSugestion.Size = New System.Drawing.Size(371, 26)
        Me.txtOtherSugestion.TabIndex = 21
        '
        'cmdTempSave
        '
        Me.cmdTempSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdTempSave.Location = New System.Drawing.Point(791, 630)
        Me.cmdTempSave.Name = "cmdTempSave"
        Me.cmdTempSave.Size = New System.Drawing.Size(112, 50)
        Me.cmdTempSave.TabIndex = 77
        Me.cmdTempSave.Text = "Προσωρινή Αποθήκευση"
        Me.cmdTempSave.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(10, 628)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(110, 52)
        Me.cmdCancel.TabIndex = 76
        Me.cmdCancel.Text = "Επιστροφή"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Location = New System.Drawing.Point(700, 630)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(85, 50)
        Me.cmdSave.TabIndex = 75
        Me.cmdSave.Text = "Υποβολή"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'llblOtherStudents
        '
        Me.llblOtherStudents.AutoSize = True
        Me.llblOtherStudents.Location = New System.Drawing.Point(185, 42)
        Me.llblOtherStudents.Name = "llblOtherStudents"
        Me.llblOtherStudents.Size = New System.Drawing.Size(290, 20)
        Me.llblOtherStudents.TabIndex = 74
        Me.llblOtherStudents.TabStop = True
        Me.llblOtherStudents.Text = "Πατήστε εδώ για να επιλέξετε μαθητές"
        '
        'lblDate
        '
        Me.lblDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDate.Location = New System.Drawing.Point(659, 13)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(252, 19)
        Me.lblDate.TabIndex = 80
        Me.lblDate.Text = "Label1"
        Me.lblDate.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmdPunish
        '
        Me.cmdPunish.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPunish.Location = New System.Drawing.Point(367, 630)
        Me.cmdPunish.Name = "cmdPunish"
        Me.cmdPunish.Size = New System.Drawing.Size(220, 50)
        Me.cmdPunish.TabIndex = 84
        Me.cmdPunish.Text = "Εμφάνιση/Επιβολή Ποινής"
        Me.cmdPunish.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.Location = New System.Drawing.Point(126, 630)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(100, 50)
        Me.cmdDelete.TabIndex = 82
        Me.cmdDelete.Text = "Διαγραφή"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'gbSugestions
        '
        Me.gbSugestions.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbSugestions.Controls.Add(Me.Label10)
        Me.gbSugestions.Controls.Add(Me.chkNoSugestion)
        Me.gbSugestions.Controls.Add(Me.chkSug1)
        Me.gbSugestions.Controls.Add(Me.chkSug2)
        Me.gbSugestions.Controls.Add(Me.chkSug3)
        Me.gbSugestions.Controls.Add(Me.chkSug4)
        Me.gbSugestions.Controls.Add(Me.chkSug5)
        Me.gbSugestions.Controls.Add(Me.chkNotInc)
        Me.gbSugestions.Controls.Add(Me.txtOtherSugestion)
        Me.gbSugestions.Location = New System.Drawing.Point(352, 359)
        Me.gbSugestions.Name = "gbSugestions"
        Me.gbSugestions.Size = New System.Drawing.Size(561, 249)
        Me.gbSugestions.TabIndex = 81
        Me.gbSugestions.TabStop = False
        Me.gbSugestions.Text = "Εισηγήσεις προς τη διεύθυνση που αφορούν στην ποινή"
        '
        'chkNotInc
        '
        Me.chkNotInc.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkNotInc.AutoSize = True
        Me.chkNotInc.Location = New System.Drawing.Point(14, 222)
        Me.chkNotInc.Name = "chkNotInc"
        Me.chkNotInc.Size = New System.Drawing.Size(134, 24)
        Me.chkNotInc.TabIndex = 20
        Me.chkNotInc.Text = "Άλλη εισήγηση"
        Me.chkNotInc.UseVisualStyleBackColor = True
        '
        'txtOffenceDetails
        '
        Me.txtOffenceDetails.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOffenceDetails.Location = New System.Drawing.Point(14, 269)
        Me.txtOffenceDetails.Multiline = True
        Me.txtOffenceDetails.Name = "txtOffenceDetails"
        Me.txtOffenceDetails.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtOffenceDetails.Size = New System.Drawing.Size(897, 84)
        Me.txtOffenceDetails.TabIndex = 65
        '
        'cmdPrint
        '
        Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrint.Location = New System.Drawing.Point(593, 630)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(101, 50)
        Me.cmdPrint.TabIndex = 78
        Me.cmdPrint.Text = "Εκτύπωση"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'pnlPunishment
        '
        Me.pnlPunishment.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlPunishment.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlPunishment.Controls.Add(Me.rtbContactDetails)
        Me.pnlPunishment.Controls.Add(Me.llblOffence_Assign)
        Me.pnlPunishment.Controls.Add(Me.cmdPun_PunishmentHistory)
        Me.pnlPunishment.Controls.Add(Me.lblPun_TeacherBD)
        Me.pnlPunishment.Controls.Add(Me.cmdPun_EnableEditing)
        Me.pnlPunishment.Controls.Add(Me.dtPun_ContactTime)
        Me.pnlPunishment.Controls.Add(Me.dtPun_ContactDate)
        Me.pnlPunishment.Controls.Add(Me.cbPun_ContactMeans)
        Me.pnlPunishment.Controls.Add(Me.chkContactParents)
        Me.pnlPunishment.Controls.Add(Me.chklbPunishment)
        Me.pnlPunishment.Controls.Add(Me.txtPun_Other)
        Me.pnlPunishment.Controls.Add(Me.cbPun_SusPar)
        Me.pnlPunishment.Controls.Add(Me.cbPun_PerDay)
        Me.pnlPunishment.Controls.Add(Me.cbPun_No)
        Me.pnlPunishment.Controls.Add(Me.Label5)
        Me.pnlPunishment.Controls.Add(Me.Label3)
        Me.pnlPunishment.Controls.Add(Me.cmdPun_Save)
        Me.pnlPunishment.Controls.Add(Me.cmdPun_TempSave)
        Me.pnlPunishment.Controls.Add(Me.cbPun_Students)
        Me.pnlPunishment.Controls.Add(Me.Label1)
        Me.pnlPunishment.Controls.Add(Me.txtPun_Comments)
        Me.pnlPunishment.Location = New System.Drawing.Point(10, 359)
        Me.pnlPunishment.Name = "pnlPunishment"
        Me.pnlPunishment.Size = New System.Drawing.Size(903, 265)
        Me.pnlPunishment.TabIndex = 85
        Me.pnlPunishment.Visible = False
        '
        'rtbContactDetails
        '
        Me.rtbContactDetails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtbContactDetails.Location = New System.Drawing.Point(16, 245)
        Me.rtbContactDetails.Name = "rtbContactDetails"
        Me.rtbContactDetails.Size = New System.Drawing.Size(666, 10)
        Me.rtbContactDetails.TabIndex = 23
        Me.rtbContactDetails.Text = ""
        '
        'llblOffence_Assign
        '
        Me.llblOffence_Assign.AutoSize = True
        Me.llblOffence_Assign.Location = New System.Drawing.Point(843, 118)
        Me.llblOffence_Assign.Name = "llblOffence_Assign"
        Me.llblOffence_Assign.Size = New System.Drawing.Size(246, 20)
        Me.llblOffence_Assign.TabIndex = 22
        Me.llblOffence_Assign.TabStop = True
        Me.llblOffence_Assign.Text = "Ανάθεση Π.Μ. (SMS, Επιστολή)..."
        Me.llblOffence_Assign.Visible = False
        '
        'cmdPun_PunishmentHistory
        '
        Me.cmdPun_PunishmentHistory.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPun_PunishmentHistory.Location = New System.Drawing.Point(686, 165)
        Me.cmdPun_PunishmentHistory.Name = "cmdPun_PunishmentHistory"
        Me.cmdPun_PunishmentHistory.Size = New System.Drawing.Size(203, 34)
        Me.cmdPun_PunishmentHistory.TabIndex = 21
        Me.cmdPun_PunishmentHistory.Text = "Ιστορικό Μαθητή"
        Me.cmdPun_PunishmentHistory.UseVisualStyleBackColor = True
        '
        'lblPun_TeacherBD
        '
        Me.lblPun_TeacherBD.AutoSize = True
        Me.lblPun_TeacherBD.Location = New System.Drawing.Point(636, 12)
        Me.lblPun_TeacherBD.Name = "lblPun_TeacherBD"
        Me.lblPun_TeacherBD.Size = New System.Drawing.Size(66, 20)
        Me.lblPun_TeacherBD.TabIndex = 20
        Me.lblPun_TeacherBD.Text = "Label13"
        '
        'cmdPun_EnableEditing
        '
        Me.cmdPun_EnableEditing.Location = New System.Drawing.Point(636, 6)
        Me.cmdPun_EnableEditing.Name = "cmdPun_EnableEditing"
        Me.cmdPun_EnableEditing.Size = New System.Drawing.Size(255, 32)
        Me.cmdPun_EnableEditing.TabIndex = 19
        Me.cmdPun_EnableEditing.Text = "Ενεργοποίηση Επεξεργασίας"
        Me.cmdPun_EnableEditing.UseVisualStyleBackColor = True
        '
        'dtPun_ContactTime
        '
        Me.dtPun_ContactTime.CustomFormat = "HH:mm"
        Me.dtPun_ContactTime.Enabled = False
        Me.dtPun_ContactTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtPun_ContactTime.Location = New System.Drawing.Point(604, 213)
        Me.dtPun_ContactTime.Name = "dtPun_ContactTime"
        Me.dtPun_ContactTime.ShowUpDown = True
        Me.dtPun_ContactTime.Size = New System.Drawing.Size(73, 26)
        Me.dtPun_ContactTime.TabIndex = 18
        '
        'dtPun_ContactDate
        '
        Me.dtPun_ContactDate.Enabled = False
        Me.dtPun_ContactDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtPun_ContactDate.Location = New System.Drawing.Point(477, 214)
        Me.dtPun_ContactDate.Name = "dtPun_ContactDate"
        Me.dtPun_ContactDate.Size = New System.Drawing.Size(121, 26)
        Me.dtPun_ContactDate.TabIndex = 17
        '
        'cbPun_ContactMeans
        '
        Me.cbPun_ContactMeans.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPun_ContactMeans.Enabled = False
        Me.cbPun_ContactMeans.FormattingEnabled = True
        Me.cbPun_ContactMeans.Items.AddRange(New Object() {"Τηλεφωνικώς", "Προσωπικά - Προφορικά", "Με επιστολή", "Με γραπτό μήνυμα (SMS)"})
        Me.cbPun_ContactMeans.Location = New System.Drawing.Point(276, 215)
        Me.cbPun_ContactMeans.Name = "cbPun_ContactMeans"
        Me.cbPun_ContactMeans.Size = New System.Drawing.Size(195, 28)
        Me.cbPun_ContactMeans.TabIndex = 16
        '
        'chkContactParents
        '
        Me.chkContactParents.AutoSize = True
        Me.chkContactParents.Location = New System.Drawing.Point(13, 218)
        Me.chkContactParents.Name = "chkContactParents"
        Me.chkContactParents.Size = New System.Drawing.Size(262, 24)
        Me.chkContactParents.TabIndex = 15
        Me.chkContactParents.Text = "Επικοινωνία με γονείς/κηδεμόνες:"
        Me.chkContactParents.UseVisualStyleBackColor = True
        '
        'chklbPunishment
        '
        Me.chklbPunishment.BackColor = System.Drawing.SystemColors.Control
        Me.chklbPunishment.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.chklbPunishment.CheckOnClick = True
        Me.chklbPunishment.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.chklbPunishment.FormattingEnabled = True
        Me.chklbPunishment.Items.AddRange(New Object() {"Αποβολή", "Παιδαγωγικός Διάλογος", "Παρατήρηση - Επίπληξη", "Άλλο"})
        Me.chklbPunishment.Location = New System.Drawing.Point(138, 114)
        Me.chklbPunishment.Name = "chklbPunishment"
        Me.chklbPunishment.Size = New System.Drawing.Size(249, 96)
        Me.chklbPunishment.TabIndex = 13
        '
        'txtPun_Other
        '
        Me.txtPun_Other.Enabled = False
        Me.txtPun_Other.Location = New System.Drawing.Point(393, 149)
        Me.txtPun_Other.Multiline = True
        Me.txtPun_Other.Name = "txtPun_Other"
        Me.txtPun_Other.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtPun_Other.Size = New System.Drawing.Size(289, 63)
        Me.txtPun_Other.TabIndex = 12
        '
        'cbPun_SusPar
        '
        Me.cbPun_SusPar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPun_SusPar.Enabled = False
        Me.cbPun_SusPar.FormattingEnabled = True
        Me.cbPun_SusPar.Items.AddRange(New Object() {"χωρίς αναστολή", "με αναστολή"})
        Me.cbPun_SusPar.Location = New System.Drawing.Point(683, 115)
        Me.cbPun_SusPar.Name = "cbPun_SusPar"
        Me.cbPun_SusPar.Size = New System.Drawing.Size(154, 28)
        Me.cbPun_SusPar.TabIndex = 9
        '
        'cbPun_PerDay
        '
        Me.cbPun_PerDay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPun_PerDay.Enabled = False
        Me.cbPun_PerDay.FormattingEnabled = True
        Me.cbPun_PerDay.Items.AddRange(New Object() {"περίοδος(οι) αποβολή", "μέρα(ες) αποβολή"})
        Me.cbPun_PerDay.Location = New System.Drawing.Point(469, 115)
        Me.cbPun_PerDay.Name = "cbPun_PerDay"
        Me.cbPun_PerDay.Size = New System.Drawing.Size(208, 28)
        Me.cbPun_PerDay.TabIndex = 8
        '
        'cbPun_No
        '
        Me.cbPun_No.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPun_No.Enabled = False
        Me.cbPun_No.FormattingEnabled = True
        Me.cbPun_No.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16"})
        Me.cbPun_No.Location = New System.Drawing.Point(393, 115)
        Me.cbPun_No.Name = "cbPun_No"
        Me.cbPun_No.Size = New System.Drawing.Size(70, 28)
        Me.cbPun_No.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(9, 114)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(103, 20)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Παιδ. Μέτρο:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 11)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(101, 20)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Μαθητής/ές:"
        '
        'cmdPun_Save
        '
        Me.cmdPun_Save.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPun_Save.Location = New System.Drawing.Point(686, 205)
        Me.cmdPun_Save.Name = "cmdPun_Save"
        Me.cmdPun_Save.Size = New System.Drawing.Size(85, 50)
        Me.cmdPun_Save.TabIndex = 4
        Me.cmdPun_Save.Text = "Υποβολή"
        Me.cmdPun_Save.UseVisualStyleBackColor = True
        '
        'cmdPun_TempSave
        '
        Me.cmdPun_TempSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPun_TempSave.Location = New System.Drawing.Point(777, 205)
        Me.cmdPun_TempSave.Name = "cmdPun_TempSave"
        Me.cmdPun_TempSave.Size = New System.Drawing.Size(112, 50)
        Me.cmdPun_TempSave.TabIndex = 3
        Me.cmdPun_TempSave.Text = "Προσωρινή Αποθήκευση"
        Me.cmdPun_TempSave.UseVisualStyleBackColor = True
        '
        'cbPun_Students
        '
        Me.cbPun_Students.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPun_Students.FormattingEnabled = True
        Me.cbPun_Students.Location = New System.Drawing.Point(138, 8)
        Me.cbPun_Students.Name = "cbPun_Students"
        Me.cbPun_Students.Size = New System.Drawing.Size(492, 28)
        Me.cbPun_Students.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(9, 49)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(124, 48)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Εξέταση Παραπτώματος:"
        '
        'txtPun_Comments
        '
        Me.txtPun_Comments.Location = New System.Drawing.Point(138, 46)
        Me.txtPun_Comments.Multiline = True
        Me.txtPun_Comments.Name = "txtPun_Comments"
        Me.txtPun_Comments.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtPun_Comments.Size = New System.Drawing.Size(755, 63)
        Me.txtPun_Comments.TabIndex = 0
        '
        'dtOfDate
        '
        Me.dtOfDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtOfDate.Location = New System.Drawing.Point(355, 180)
        Me.dtOfDate.Name = "dtOfDate"
        Me.dtOfDate.Size = New System.Drawing.Size(152, 26)
        Me.dtOfDate.TabIndex = 86
        '
        'cbOfLocation
        '
        Me.cbOfLocation.FormattingEnabled = True
        Me.cbOfLocation.Items.AddRange(New Object() {"Μάθημα", "Διάλειμμα", "Εκδρομή", "Εκκλησιασμός", "Όμιλοι", "Άλλη Δραστηριότητα"})
        Me.cbOfLocation.Location = New System.Drawing.Point(607, 182)
        Me.cbOfLocation.Name = "cbOfLocation"
        Me.cbOfLocation.Size = New System.Drawing.Size(171, 28)
        Me.cbOfLocation.TabIndex = 87
        '
        'dtOfTime
        '
        Me.dtOfTime.CustomFormat = "HH:mm"
        Me.dtOfTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtOfTime.Location = New System.Drawing.Point(834, 180)
        Me.dtOfTime.Name = "dtOfTime"
        Me.dtOfTime.ShowUpDown = True
        Me.dtOfTime.Size = New System.Drawing.Size(70, 26)
        Me.dtOfTime.TabIndex = 88
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(179, 185)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(170, 20)
        Me.Label8.TabIndex = 89
        Me.Label8.Text = "Ημερ. Παραπτώματος:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(513, 185)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(88, 20)
        Me.Label9.TabIndex = 90
        Me.Label9.Text = "Τοποθεσία:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(784, 185)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(44, 20)
        Me.Label11.TabIndex = 91
        Me.Label11.Text = "Ώρα:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(15, 13)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(106, 20)
        Me.Label13.TabIndex = 92
        Me.Label13.Text = "Καταγγέλλων:"
        '
        'lblTeacher
        '
        Me.lblTeacher.AutoEllipsis = True
        Me.lblTeacher.Location = New System.Drawing.Point(127, 13)
        Me.lblTeacher.Name = "lblTeacher"
        Me.lblTeacher.Size = New System.Drawing.Size(225, 20)
        Me.lblTeacher.TabIndex = 93
        Me.lblTeacher.Text = "Label15"
        '
        'Frmoffense
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(923, 692)
        Me.Controls.Add(Me.lblTeacher)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.dtOfTime)
        Me.Controls.Add(Me.cbOfLocation)
        Me.Controls.Add(Me.dtOfDate)
        Me.Controls.Add(Me.pnlPunishment)
        Me.Controls.Add(Me.llblOtherStudents)
        Me.Controls.Add(Me.txtOtherStudents)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtOffenceAdditionalInfo)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtOffenceName)
        Me.Controls.Add(Me.dgvStudents)
        Me.Controls.Add(Me.cmdEnableEditing)
        Me.Controls.Add(Me.cmdTempSave)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.lblDate)
        Me.Controls.Add(Me.cmdPunish)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.gbSugestions)
        Me.Controls.Add(Me.txtOffenceDetails)
        Me.Controls.Add(Me.cmdPrint)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MinimumSize = New System.Drawing.Size(939, 714)
        Me.Name = "Frmoffense"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Καταχώρηση Καταγγελίας"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.dgvStudents, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbSugestions.ResumeLayout(False)
        Me.gbSugestions.PerformLayout()
        Me.pnlPunishment.ResumeLayout(False)
        Me.pnlPunishment.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
