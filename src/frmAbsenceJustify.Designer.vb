<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbsenceJustify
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
        Me.dgvClasses = New System.Windows.Forms.DataGridView()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.dgvWeek = New System.Windows.Forms.DataGridView()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.chkShowAll = New System.Windows.Forms.CheckBox()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblUnc = New System.Windows.Forms.Label()
        Me.lblTotDel = New System.Windows.Forms.Label()
        Me.lbltotAbs = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblFirstName = New System.Windows.Forms.Label()
        Me.lblLastName = New System.Windows.Forms.Label()
        Me.lblAM = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lblUnjustified = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lblJustified = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblJustifyDoctor = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lblJustifyParent = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.lblExpelled = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.lblNotClassified = New System.Windows.Forms.Label()
        Me.lblSaveMessage = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.lblDelay2Count = New System.Windows.Forms.Label()
        CType(Me.dgvClasses, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvWeek, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvClasses
        '
        Me.dgvClasses.AllowUserToAddRows = False
        Me.dgvClasses.AllowUserToDeleteRows = False
        Me.dgvClasses.AllowUserToResizeColumns = False
        Me.dgvClasses.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvClasses.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvClasses.Location = New System.Drawing.Point(13, 15)
        Me.dgvClasses.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvClasses.Name = "dgvClasses"
        Me.dgvClasses.RowHeadersVisible = False
        Me.dgvClasses.Size = New System.Drawing.Size(73, 650)
        Me.dgvClasses.TabIndex = 0
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Location = New System.Drawing.Point(93, 15)
        Me.DateTimePicker1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(298, 26)
        Me.DateTimePicker1.TabIndex = 1
        '
        'dgvWeek
        '
        Me.dgvWeek.AllowUserToAddRows = False
        Me.dgvWeek.AllowUserToDeleteRows = False
        Me.dgvWeek.AllowUserToResizeColumns = False
        Me.dgvWeek.AllowUserToResizeRows = False
        Me.dgvWeek.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvWeek.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvWeek.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvWeek.Location = New System.Drawing.Point(93, 49)
        Me.dgvWeek.Name = "dgvWeek"
        Me.dgvWeek.RowHeadersVisible = False
        Me.dgvWeek.Size = New System.Drawing.Size(865, 235)
        Me.dgvWeek.TabIndex = 2
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(388, 293)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(227, 20)
        Me.Label8.TabIndex = 35
        Me.Label8.Text = "Δεν έχουν περαστεί παρουσίες"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Red
        Me.Label7.Location = New System.Drawing.Point(271, 293)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(109, 20)
        Me.Label7.TabIndex = 34
        Me.Label7.Text = "ΟΝΟΜΑ ΚΑΘ."
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(836, 293)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(116, 20)
        Me.Label12.TabIndex = 32
        Me.Label12.Text = "Παρατ./Δραστ."
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(691, 293)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(69, 20)
        Me.Label6.TabIndex = 33
        Me.Label6.Text = "Απουσία"
        '
        'PictureBox3
        '
        Me.PictureBox3.BackColor = System.Drawing.Color.Yellow
        Me.PictureBox3.Location = New System.Drawing.Point(768, 294)
        Me.PictureBox3.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(60, 20)
        Me.PictureBox3.TabIndex = 29
        Me.PictureBox3.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.Red
        Me.PictureBox2.Location = New System.Drawing.Point(623, 294)
        Me.PictureBox2.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(60, 20)
        Me.PictureBox2.TabIndex = 30
        Me.PictureBox2.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(155, 293)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(108, 20)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = "Καθυστέρηση"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Green
        Me.PictureBox1.Location = New System.Drawing.Point(94, 293)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(60, 20)
        Me.PictureBox1.TabIndex = 28
        Me.PictureBox1.TabStop = False
        '
        'chkShowAll
        '
        Me.chkShowAll.AutoSize = True
        Me.chkShowAll.Location = New System.Drawing.Point(13, 673)
        Me.chkShowAll.Name = "chkShowAll"
        Me.chkShowAll.Size = New System.Drawing.Size(240, 24)
        Me.chkShowAll.TabIndex = 36
        Me.chkShowAll.Text = "Εμφάνιση Όλων των Τμημάτων"
        Me.chkShowAll.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Location = New System.Drawing.Point(842, 658)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(119, 33)
        Me.cmdSave.TabIndex = 37
        Me.cmdSave.Text = "Αποθήκευση"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(94, 320)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(572, 20)
        Me.Label1.TabIndex = 38
        Me.Label1.Text = "Πατήστε διπλό κλικ στο όνομα του μαθητή για να δείτε λεπτομέριες απουσιών."
        '
        'lblUnc
        '
        Me.lblUnc.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblUnc.AutoSize = True
        Me.lblUnc.Location = New System.Drawing.Point(465, 481)
        Me.lblUnc.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblUnc.Name = "lblUnc"
        Me.lblUnc.Size = New System.Drawing.Size(36, 20)
        Me.lblUnc.TabIndex = 44
        Me.lblUnc.Text = "999"
        '
        'lblTotDel
        '
        Me.lblTotDel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTotDel.AutoSize = True
        Me.lblTotDel.Location = New System.Drawing.Point(465, 461)
        Me.lblTotDel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTotDel.Name = "lblTotDel"
        Me.lblTotDel.Size = New System.Drawing.Size(36, 20)
        Me.lblTotDel.TabIndex = 43
        Me.lblTotDel.Text = "999"
        '
        'lbltotAbs
        '
        Me.lbltotAbs.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbltotAbs.AutoSize = True
        Me.lbltotAbs.Location = New System.Drawing.Point(465, 439)
        Me.lbltotAbs.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbltotAbs.Name = "lbltotAbs"
        Me.lbltotAbs.Size = New System.Drawing.Size(36, 20)
        Me.lbltotAbs.TabIndex = 42
        Me.lbltotAbs.Text = "999"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(94, 481)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(342, 20)
        Me.Label2.TabIndex = 41
        Me.Label2.Text = "Περίοδοι για τις οποίες δεν υπάρχουν στοιχεία:"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(312, 461)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(124, 20)
        Me.Label3.TabIndex = 40
        Me.Label3.Text = "Καθυστερήσεις:"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(126, 439)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(310, 20)
        Me.Label4.TabIndex = 39
        Me.Label4.Text = "Σύνολο Απουσιών (Συμπ. καθυστερήσεων):"
        '
        'lblFirstName
        '
        Me.lblFirstName.AutoSize = True
        Me.lblFirstName.Location = New System.Drawing.Point(632, 406)
        Me.lblFirstName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblFirstName.Name = "lblFirstName"
        Me.lblFirstName.Size = New System.Drawing.Size(0, 20)
        Me.lblFirstName.TabIndex = 48
        '
        'lblLastName
        '
        Me.lblLastName.AutoSize = True
        Me.lblLastName.Location = New System.Drawing.Point(458, 406)
        Me.lblLastName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLastName.Name = "lblLastName"
        Me.lblLastName.Size = New System.Drawing.Size(0, 20)
        Me.lblLastName.TabIndex = 47
        '
        'lblAM
        '
        Me.lblAM.AutoSize = True
        Me.lblAM.Location = New System.Drawing.Point(406, 406)
        Me.lblAM.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAM.Name = "lblAM"
        Me.lblAM.Size = New System.Drawing.Size(0, 20)
        Me.lblAM.TabIndex = 46
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(94, 406)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(297, 20)
        Me.Label9.TabIndex = 45
        Me.Label9.Text = "Λεπτομέρειες Απουσιών για το μαθητή:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(94, 532)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(127, 20)
        Me.Label10.TabIndex = 49
        Me.Label10.Text = "Αδικαιολόγητες:"
        '
        'lblUnjustified
        '
        Me.lblUnjustified.AutoSize = True
        Me.lblUnjustified.Location = New System.Drawing.Point(233, 532)
        Me.lblUnjustified.Name = "lblUnjustified"
        Me.lblUnjustified.Size = New System.Drawing.Size(36, 20)
        Me.lblUnjustified.TabIndex = 50
        Me.lblUnjustified.Text = "999"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(94, 552)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(133, 20)
        Me.Label11.TabIndex = 51
        Me.Label11.Text = "Δικαιολογημένες:"
        '
        'lblJustified
        '
        Me.lblJustified.AutoSize = True
        Me.lblJustified.Location = New System.Drawing.Point(233, 552)
        Me.lblJustified.Name = "lblJustified"
        Me.lblJustified.Size = New System.Drawing.Size(36, 20)
        Me.lblJustified.TabIndex = 52
        Me.lblJustified.Text = "999"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(275, 552)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(68, 20)
        Me.Label13.TabIndex = 53
        Me.Label13.Text = "(Ιατρού:"
        '
        'lblJustifyDoctor
        '
        Me.lblJustifyDoctor.AutoSize = True
        Me.lblJustifyDoctor.Location = New System.Drawing.Point(349, 552)
        Me.lblJustifyDoctor.Name = "lblJustifyDoctor"
        Me.lblJustifyDoctor.Size = New System.Drawing.Size(36, 20)
        Me.lblJustifyDoctor.TabIndex = 54
        Me.lblJustifyDoctor.Text = "999"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(391, 552)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(138, 20)
        Me.Label15.TabIndex = 55
        Me.Label15.Text = ", Γονέα/Κηδεμόνα:"
        '
        'lblJustifyParent
        '
        Me.lblJustifyParent.AutoSize = True
        Me.lblJustifyParent.Location = New System.Drawing.Point(535, 552)
        Me.lblJustifyParent.Name = "lblJustifyParent"
        Me.lblJustifyParent.Size = New System.Drawing.Size(36, 20)
        Me.lblJustifyParent.TabIndex = 56
        Me.lblJustifyParent.Text = "999"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(577, 552)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(94, 20)
        Me.Label14.TabIndex = 57
        Me.Label14.Text = ", Αποβολές:"
        '
        'lblExpelled
        '
        Me.lblExpelled.AutoSize = True
        Me.lblExpelled.Location = New System.Drawing.Point(677, 552)
        Me.lblExpelled.Name = "lblExpelled"
        Me.lblExpelled.Size = New System.Drawing.Size(36, 20)
        Me.lblExpelled.TabIndex = 58
        Me.lblExpelled.Text = "999"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(719, 552)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(14, 20)
        Me.Label17.TabIndex = 59
        Me.Label17.Text = ")"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(94, 572)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(132, 20)
        Me.Label16.TabIndex = 60
        Me.Label16.Text = "Αχαρακτήριστες:"
        '
        'lblNotClassified
        '
        Me.lblNotClassified.AutoSize = True
        Me.lblNotClassified.Location = New System.Drawing.Point(233, 572)
        Me.lblNotClassified.Name = "lblNotClassified"
        Me.lblNotClassified.Size = New System.Drawing.Size(36, 20)
        Me.lblNotClassified.TabIndex = 61
        Me.lblNotClassified.Text = "999"
        '
        'lblSaveMessage
        '
        Me.lblSaveMessage.AutoSize = True
        Me.lblSaveMessage.Location = New System.Drawing.Point(94, 612)
        Me.lblSaveMessage.Name = "lblSaveMessage"
        Me.lblSaveMessage.Size = New System.Drawing.Size(661, 20)
        Me.lblSaveMessage.TabIndex = 62
        Me.lblSaveMessage.Text = "Τα στοιχεία που εμφανίζονται δεν περιλαμβάνουν τις αλλαγές που δεν είναι αποθηκευμ" & _
    "ένες."
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(94, 340)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(591, 20)
        Me.Label18.TabIndex = 38
        Me.Label18.Text = "Πατήστε διπλό κλικ στο τμήμα για να δείτε απουσίες ανα μάθημα και εφταπλάσια."
        '
        'cmdPrint
        '
        Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrint.Enabled = False
        Me.cmdPrint.Location = New System.Drawing.Point(723, 658)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(105, 33)
        Me.cmdPrint.TabIndex = 63
        Me.cmdPrint.Text = "Εκτύπωση"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'lblDelay2Count
        '
        Me.lblDelay2Count.AutoSize = True
        Me.lblDelay2Count.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblDelay2Count.ForeColor = System.Drawing.Color.Red
        Me.lblDelay2Count.Location = New System.Drawing.Point(95, 501)
        Me.lblDelay2Count.Name = "lblDelay2Count"
        Me.lblDelay2Count.Size = New System.Drawing.Size(675, 17)
        Me.lblDelay2Count.TabIndex = 64
        Me.lblDelay2Count.Text = "Δεν υπολογίζονται στο άθροισμα οι καθυστερήσεις που είναι κάτω από το όριο που τέ" & _
    "θηκε από το σχολείο"
        '
        'frmAbsenceJustify
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(973, 703)
        Me.Controls.Add(Me.lblDelay2Count)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.lblSaveMessage)
        Me.Controls.Add(Me.lblNotClassified)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.lblExpelled)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.lblJustifyParent)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.lblJustifyDoctor)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.lblJustified)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.lblUnjustified)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.lblFirstName)
        Me.Controls.Add(Me.lblLastName)
        Me.Controls.Add(Me.lblAM)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.lblUnc)
        Me.Controls.Add(Me.lblTotDel)
        Me.Controls.Add(Me.lbltotAbs)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.chkShowAll)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.dgvWeek)
        Me.Controls.Add(Me.DateTimePicker1)
        Me.Controls.Add(Me.dgvClasses)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmAbsenceJustify"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Δικαιολόγηση Απουσιών"
        CType(Me.dgvClasses, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvWeek, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvClasses As System.Windows.Forms.DataGridView
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents dgvWeek As System.Windows.Forms.DataGridView
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents chkShowAll As System.Windows.Forms.CheckBox
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblUnc As System.Windows.Forms.Label
    Friend WithEvents lblTotDel As System.Windows.Forms.Label
    Friend WithEvents lbltotAbs As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblFirstName As System.Windows.Forms.Label
    Friend WithEvents lblLastName As System.Windows.Forms.Label
    Friend WithEvents lblAM As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lblUnjustified As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lblJustified As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents lblJustifyDoctor As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents lblJustifyParent As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents lblExpelled As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents lblNotClassified As System.Windows.Forms.Label
    Friend WithEvents lblSaveMessage As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents lblDelay2Count As System.Windows.Forms.Label
End Class
