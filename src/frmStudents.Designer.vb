<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStudents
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStudents))
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.rbStudents = New System.Windows.Forms.RadioButton()
        Me.rbTeachers = New System.Windows.Forms.RadioButton()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.cmdAddPicture = New System.Windows.Forms.Button()
        Me.cmdDeletePicture = New System.Windows.Forms.Button()
        Me.cmdAddPictureBulk = New System.Windows.Forms.Button()
        Me.cmdDeletePictureAll = New System.Windows.Forms.Button()
        Me.lblPhotoInstructions = New System.Windows.Forms.Label()
        Me.pbStudentImage = New System.Windows.Forms.PictureBox()
        Me.lblStudent = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CmdAdd = New System.Windows.Forms.Button()
        Me.txtFirstName = New System.Windows.Forms.TextBox()
        Me.txtLastName = New System.Windows.Forms.TextBox()
        Me.cbClass = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtAM = New System.Windows.Forms.TextBox()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cbOMP = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtAM_New = New System.Windows.Forms.TextBox()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbStudentImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridView1.Location = New System.Drawing.Point(13, 48)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(527, 358)
        Me.DataGridView1.TabIndex = 0
        '
        'rbStudents
        '
        Me.rbStudents.AutoSize = True
        Me.rbStudents.Checked = True
        Me.rbStudents.Location = New System.Drawing.Point(18, 14)
        Me.rbStudents.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbStudents.Name = "rbStudents"
        Me.rbStudents.Size = New System.Drawing.Size(93, 24)
        Me.rbStudents.TabIndex = 1
        Me.rbStudents.TabStop = True
        Me.rbStudents.Text = "Μαθητές"
        Me.rbStudents.UseVisualStyleBackColor = True
        '
        'rbTeachers
        '
        Me.rbTeachers.AutoSize = True
        Me.rbTeachers.Location = New System.Drawing.Point(119, 14)
        Me.rbTeachers.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbTeachers.Name = "rbTeachers"
        Me.rbTeachers.Size = New System.Drawing.Size(106, 24)
        Me.rbTeachers.TabIndex = 2
        Me.rbTeachers.TabStop = True
        Me.rbTeachers.Text = "Καθηγητές"
        Me.rbTeachers.UseVisualStyleBackColor = True
        '
        'cmdExit
        '
        Me.cmdExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExit.Location = New System.Drawing.Point(13, 414)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(103, 38)
        Me.cmdExit.TabIndex = 3
        Me.cmdExit.Text = "Έξοδος"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'cmdAddPicture
        '
        Me.cmdAddPicture.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAddPicture.Location = New System.Drawing.Point(620, 290)
        Me.cmdAddPicture.Name = "cmdAddPicture"
        Me.cmdAddPicture.Size = New System.Drawing.Size(98, 30)
        Me.cmdAddPicture.TabIndex = 5
        Me.cmdAddPicture.Text = "Εισαγωγή"
        Me.cmdAddPicture.UseVisualStyleBackColor = True
        Me.cmdAddPicture.Visible = False
        '
        'cmdDeletePicture
        '
        Me.cmdDeletePicture.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDeletePicture.Location = New System.Drawing.Point(724, 290)
        Me.cmdDeletePicture.Name = "cmdDeletePicture"
        Me.cmdDeletePicture.Size = New System.Drawing.Size(98, 30)
        Me.cmdDeletePicture.TabIndex = 5
        Me.cmdDeletePicture.Text = "Διαγραφή"
        Me.cmdDeletePicture.UseVisualStyleBackColor = True
        Me.cmdDeletePicture.Visible = False
        '
        'cmdAddPictureBulk
        '
        Me.cmdAddPictureBulk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAddPictureBulk.Location = New System.Drawing.Point(622, 326)
        Me.cmdAddPictureBulk.Name = "cmdAddPictureBulk"
        Me.cmdAddPictureBulk.Size = New System.Drawing.Size(200, 60)
        Me.cmdAddPictureBulk.TabIndex = 6
        Me.cmdAddPictureBulk.Text = "Μαζική Εισαγωγή φωτογραφιών από φάκελο"
        Me.cmdAddPictureBulk.UseVisualStyleBackColor = True
        '
        'cmdDeletePictureAll
        '
        Me.cmdDeletePictureAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDeletePictureAll.Location = New System.Drawing.Point(622, 392)
        Me.cmdDeletePictureAll.Name = "cmdDeletePictureAll"
        Me.cmdDeletePictureAll.Size = New System.Drawing.Size(200, 60)
        Me.cmdDeletePictureAll.TabIndex = 7
        Me.cmdDeletePictureAll.Text = "Διαγραφή όλων των φωτογραφιών"
        Me.cmdDeletePictureAll.UseVisualStyleBackColor = True
        '
        'lblPhotoInstructions
        '
        Me.lblPhotoInstructions.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPhotoInstructions.Location = New System.Drawing.Point(598, 456)
        Me.lblPhotoInstructions.Name = "lblPhotoInstructions"
        Me.lblPhotoInstructions.Size = New System.Drawing.Size(249, 172)
        Me.lblPhotoInstructions.TabIndex = 8
        Me.lblPhotoInstructions.Visible = False
        '
        'pbStudentImage
        '
        Me.pbStudentImage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbStudentImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.pbStudentImage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pbStudentImage.Location = New System.Drawing.Point(642, 71)
        Me.pbStudentImage.Name = "pbStudentImage"
        Me.pbStudentImage.Size = New System.Drawing.Size(160, 213)
        Me.pbStudentImage.TabIndex = 4
        Me.pbStudentImage.TabStop = False
        Me.pbStudentImage.Visible = False
        '
        'lblStudent
        '
        Me.lblStudent.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStudent.Location = New System.Drawing.Point(547, 48)
        Me.lblStudent.Name = "lblStudent"
        Me.lblStudent.Size = New System.Drawing.Size(351, 20)
        Me.lblStudent.TabIndex = 9
        Me.lblStudent.Text = "Μαθητής"
        Me.lblStudent.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 501)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 20)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Όνομα:"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(-2, 533)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 20)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Επώνυμο:"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(25, 565)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(49, 20)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Τάξη:"
        '
        'CmdAdd
        '
        Me.CmdAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CmdAdd.Location = New System.Drawing.Point(102, 596)
        Me.CmdAdd.Name = "CmdAdd"
        Me.CmdAdd.Size = New System.Drawing.Size(191, 32)
        Me.CmdAdd.TabIndex = 23
        Me.CmdAdd.Text = "Προσθήκη"
        Me.CmdAdd.UseVisualStyleBackColor = True
        '
        'txtFirstName
        '
        Me.txtFirstName.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtFirstName.Location = New System.Drawing.Point(80, 498)
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.Size = New System.Drawing.Size(213, 26)
        Me.txtFirstName.TabIndex = 19
        '
        'txtLastName
        '
        Me.txtLastName.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtLastName.Location = New System.Drawing.Point(80, 530)
        Me.txtLastName.Name = "txtLastName"
        Me.txtLastName.Size = New System.Drawing.Size(213, 26)
        Me.txtLastName.TabIndex = 20
        '
        'cbClass
        '
        Me.cbClass.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbClass.FormattingEnabled = True
        Me.cbClass.Location = New System.Drawing.Point(80, 562)
        Me.cbClass.Name = "cbClass"
        Me.cbClass.Size = New System.Drawing.Size(145, 28)
        Me.cbClass.TabIndex = 21
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(37, 469)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(37, 20)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "AM:"
        '
        'txtAM
        '
        Me.txtAM.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtAM.Location = New System.Drawing.Point(80, 466)
        Me.txtAM.Name = "txtAM"
        Me.txtAM.Size = New System.Drawing.Size(213, 26)
        Me.txtAM.TabIndex = 18
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.Location = New System.Drawing.Point(285, 414)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(255, 38)
        Me.cmdDelete.TabIndex = 24
        Me.cmdDelete.Text = "Διαγραφή Επιλεγμένου Μαθητή"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(236, 565)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(125, 20)
        Me.Label5.TabIndex = 20
        Me.Label5.Text = "ΟΜΠ (αν ισχύει):"
        '
        'cbOMP
        '
        Me.cbOMP.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbOMP.FormattingEnabled = True
        Me.cbOMP.Location = New System.Drawing.Point(367, 562)
        Me.cbOMP.Name = "cbOMP"
        Me.cbOMP.Size = New System.Drawing.Size(121, 28)
        Me.cbOMP.TabIndex = 22
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(301, 469)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(69, 20)
        Me.Label6.TabIndex = 25
        Me.Label6.Text = "Νέο ΑΜ:"
        Me.Label6.Visible = False
        '
        'txtAM_New
        '
        Me.txtAM_New.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtAM_New.Location = New System.Drawing.Point(376, 466)
        Me.txtAM_New.Name = "txtAM_New"
        Me.txtAM_New.Size = New System.Drawing.Size(164, 26)
        Me.txtAM_New.TabIndex = 26
        Me.txtAM_New.Visible = False
        '
        'frmStudents
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(910, 634)
        Me.Controls.Add(Me.txtAM_New)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cbOMP)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.txtAM)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cbClass)
        Me.Controls.Add(Me.txtLastName)
        Me.Controls.Add(Me.txtFirstName)
        Me.Controls.Add(Me.CmdAdd)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblStudent)
        Me.Controls.Add(Me.lblPhotoInstructions)
        Me.Controls.Add(Me.cmdDeletePictureAll)
        Me.Controls.Add(Me.cmdAddPictureBulk)
        Me.Controls.Add(Me.cmdDeletePicture)
        Me.Controls.Add(Me.cmdAddPicture)
        Me.Controls.Add(Me.pbStudentImage)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.rbTeachers)
        Me.Controls.Add(Me.rbStudents)
        Me.Controls.Add(Me.DataGridView1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmStudents"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Επεξεργασία Μαθητών - Καθηγητών"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbStudentImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents rbStudents As System.Windows.Forms.RadioButton
    Friend WithEvents rbTeachers As System.Windows.Forms.RadioButton
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents pbStudentImage As System.Windows.Forms.PictureBox
    Friend WithEvents cmdAddPicture As System.Windows.Forms.Button
    Friend WithEvents cmdDeletePicture As System.Windows.Forms.Button
    Friend WithEvents cmdAddPictureBulk As System.Windows.Forms.Button
    Friend WithEvents cmdDeletePictureAll As System.Windows.Forms.Button
    Friend WithEvents lblPhotoInstructions As System.Windows.Forms.Label
    Friend WithEvents lblStudent As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CmdAdd As System.Windows.Forms.Button
    Friend WithEvents txtFirstName As System.Windows.Forms.TextBox
    Friend WithEvents txtLastName As System.Windows.Forms.TextBox
    Friend WithEvents cbClass As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtAM As System.Windows.Forms.TextBox
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cbOMP As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtAM_New As System.Windows.Forms.TextBox

End Class
