<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTotals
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTotals))
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.rbAll = New System.Windows.Forms.RadioButton()
        Me.rb5x = New System.Windows.Forms.RadioButton()
        Me.rb7x = New System.Windows.Forms.RadioButton()
        Me.cmdExportToExcel = New System.Windows.Forms.Button()
        Me.lblTeacherOrClass_Title = New System.Windows.Forms.Label()
        Me.lblTeacherOrClass = New System.Windows.Forms.Label()
        Me.cbSubject = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkClass = New System.Windows.Forms.CheckBox()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.lblcbStudent = New System.Windows.Forms.Label()
        Me.cbStudent = New System.Windows.Forms.ComboBox()
        Me.cmdPrint2 = New System.Windows.Forms.Button()
        Me.lblDelay2Count = New System.Windows.Forms.Label()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.dtpTo = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Beige
        Me.DataGridView1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridView1.Location = New System.Drawing.Point(13, 84)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Bisque
        Me.DataGridView1.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(820, 419)
        Me.DataGridView1.TabIndex = 0
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(696, 530)
        Me.cmdClose.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(112, 35)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Text = "Έξοδος"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'rbAll
        '
        Me.rbAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rbAll.AutoSize = True
        Me.rbAll.Checked = True
        Me.rbAll.Location = New System.Drawing.Point(30, 535)
        Me.rbAll.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbAll.Name = "rbAll"
        Me.rbAll.Size = New System.Drawing.Size(136, 24)
        Me.rbAll.TabIndex = 4
        Me.rbAll.TabStop = True
        Me.rbAll.Text = "Εμφάνιση Όλων"
        Me.rbAll.UseVisualStyleBackColor = True
        '
        'rb5x
        '
        Me.rb5x.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rb5x.AutoSize = True
        Me.rb5x.Location = New System.Drawing.Point(179, 535)
        Me.rb5x.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rb5x.Name = "rb5x"
        Me.rb5x.Size = New System.Drawing.Size(47, 24)
        Me.rb5x.TabIndex = 5
        Me.rb5x.Text = "5X"
        Me.rb5x.UseVisualStyleBackColor = True
        '
        'rb7x
        '
        Me.rb7x.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rb7x.AutoSize = True
        Me.rb7x.Location = New System.Drawing.Point(245, 535)
        Me.rb7x.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rb7x.Name = "rb7x"
        Me.rb7x.Size = New System.Drawing.Size(47, 24)
        Me.rb7x.TabIndex = 6
        Me.rb7x.Text = "7X"
        Me.rb7x.UseVisualStyleBackColor = True
        '
        'cmdExportToExcel
        '
        Me.cmdExportToExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExportToExcel.Location = New System.Drawing.Point(505, 530)
        Me.cmdExportToExcel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdExportToExcel.Name = "cmdExportToExcel"
        Me.cmdExportToExcel.Size = New System.Drawing.Size(183, 35)
        Me.cmdExportToExcel.TabIndex = 7
        Me.cmdExportToExcel.Text = "Εξαγωγή σε Excel"
        Me.cmdExportToExcel.UseVisualStyleBackColor = True
        '
        'lblTeacherOrClass_Title
        '
        Me.lblTeacherOrClass_Title.Location = New System.Drawing.Point(12, 12)
        Me.lblTeacherOrClass_Title.Name = "lblTeacherOrClass_Title"
        Me.lblTeacherOrClass_Title.Size = New System.Drawing.Size(155, 25)
        Me.lblTeacherOrClass_Title.TabIndex = 8
        Me.lblTeacherOrClass_Title.Text = "Καθηγητής:"
        Me.lblTeacherOrClass_Title.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTeacherOrClass
        '
        Me.lblTeacherOrClass.Location = New System.Drawing.Point(173, 12)
        Me.lblTeacherOrClass.Name = "lblTeacherOrClass"
        Me.lblTeacherOrClass.Size = New System.Drawing.Size(238, 25)
        Me.lblTeacherOrClass.TabIndex = 9
        Me.lblTeacherOrClass.Text = "<Όνομα Καθηγητή>"
        Me.lblTeacherOrClass.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbSubject
        '
        Me.cbSubject.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbSubject.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cbSubject.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbSubject.FormattingEnabled = True
        Me.cbSubject.Location = New System.Drawing.Point(570, 11)
        Me.cbSubject.Name = "cbSubject"
        Me.cbSubject.Size = New System.Drawing.Size(263, 28)
        Me.cbSubject.TabIndex = 10
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(493, 11)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(71, 20)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Μάθημα:"
        '
        'chkClass
        '
        Me.chkClass.AutoSize = True
        Me.chkClass.Location = New System.Drawing.Point(12, 12)
        Me.chkClass.Name = "chkClass"
        Me.chkClass.Size = New System.Drawing.Size(67, 24)
        Me.chkClass.TabIndex = 12
        Me.chkClass.Text = "Class"
        Me.chkClass.UseVisualStyleBackColor = True
        Me.chkClass.Visible = False
        '
        'cmdPrint
        '
        Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrint.Location = New System.Drawing.Point(681, 485)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(127, 35)
        Me.cmdPrint.TabIndex = 13
        Me.cmdPrint.Text = "Εκτύπωση"
        Me.cmdPrint.UseVisualStyleBackColor = True
        Me.cmdPrint.Visible = False
        '
        'lblcbStudent
        '
        Me.lblcbStudent.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblcbStudent.AutoSize = True
        Me.lblcbStudent.Location = New System.Drawing.Point(484, 51)
        Me.lblcbStudent.Name = "lblcbStudent"
        Me.lblcbStudent.Size = New System.Drawing.Size(80, 20)
        Me.lblcbStudent.TabIndex = 14
        Me.lblcbStudent.Text = "Μαθητής:"
        Me.lblcbStudent.Visible = False
        '
        'cbStudent
        '
        Me.cbStudent.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbStudent.FormattingEnabled = True
        Me.cbStudent.Location = New System.Drawing.Point(570, 48)
        Me.cbStudent.Name = "cbStudent"
        Me.cbStudent.Size = New System.Drawing.Size(263, 28)
        Me.cbStudent.TabIndex = 15
        Me.cbStudent.Visible = False
        '
        'cmdPrint2
        '
        Me.cmdPrint2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrint2.Location = New System.Drawing.Point(371, 529)
        Me.cmdPrint2.Name = "cmdPrint2"
        Me.cmdPrint2.Size = New System.Drawing.Size(127, 37)
        Me.cmdPrint2.TabIndex = 16
        Me.cmdPrint2.Text = "Εκτύπωση"
        Me.cmdPrint2.UseVisualStyleBackColor = True
        '
        'lblDelay2Count
        '
        Me.lblDelay2Count.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDelay2Count.AutoSize = True
        Me.lblDelay2Count.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblDelay2Count.ForeColor = System.Drawing.Color.Red
        Me.lblDelay2Count.Location = New System.Drawing.Point(13, 509)
        Me.lblDelay2Count.Name = "lblDelay2Count"
        Me.lblDelay2Count.Size = New System.Drawing.Size(675, 17)
        Me.lblDelay2Count.TabIndex = 18
        Me.lblDelay2Count.Text = "Δεν υπολογίζονται στο άθροισμα οι καθυστερήσεις που είναι κάτω από το όριο που τ" & _
    "έθηκε από το σχολείο"
        '
        'dtpFrom
        '
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFrom.Location = New System.Drawing.Point(60, 46)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(130, 26)
        Me.dtpFrom.TabIndex = 19
        '
        'dtpTo
        '
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpTo.Location = New System.Drawing.Point(256, 46)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(127, 26)
        Me.dtpTo.TabIndex = 20
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 51)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(42, 20)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Από:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(196, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 20)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Μέχρι:"
        '
        'frmTotals
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(846, 575)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dtpTo)
        Me.Controls.Add(Me.dtpFrom)
        Me.Controls.Add(Me.lblDelay2Count)
        Me.Controls.Add(Me.cmdPrint2)
        Me.Controls.Add(Me.cbStudent)
        Me.Controls.Add(Me.lblcbStudent)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.chkClass)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cbSubject)
        Me.Controls.Add(Me.lblTeacherOrClass)
        Me.Controls.Add(Me.lblTeacherOrClass_Title)
        Me.Controls.Add(Me.cmdExportToExcel)
        Me.Controls.Add(Me.rb7x)
        Me.Controls.Add(Me.rb5x)
        Me.Controls.Add(Me.rbAll)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.DataGridView1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmTotals"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Σύνολα Απουσιών"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents rbAll As System.Windows.Forms.RadioButton
    Friend WithEvents rb5x As System.Windows.Forms.RadioButton
    Friend WithEvents rb7x As System.Windows.Forms.RadioButton
    Friend WithEvents cmdExportToExcel As System.Windows.Forms.Button
    Friend WithEvents lblTeacherOrClass_Title As System.Windows.Forms.Label
    Friend WithEvents lblTeacherOrClass As System.Windows.Forms.Label
    Friend WithEvents cbSubject As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkClass As System.Windows.Forms.CheckBox
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents lblcbStudent As System.Windows.Forms.Label
    Friend WithEvents cbStudent As System.Windows.Forms.ComboBox
    Friend WithEvents cmdPrint2 As System.Windows.Forms.Button
    Friend WithEvents lblDelay2Count As System.Windows.Forms.Label
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
