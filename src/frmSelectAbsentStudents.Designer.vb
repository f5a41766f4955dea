Partial Class frmSelectAbsentStudents
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.lblPeriod = New System.Windows.Forms.Label()
        Me.lnk_lblTmhmaSyndidaskalia = New System.Windows.Forms.LinkLabel()
        Me.llblAdd = New System.Windows.Forms.LinkLabel()
        Me.lblSubject = New System.Windows.Forms.Label()
        Me.llblCovid = New System.Windows.Forms.LinkLabel()
        Me.DataGridView2 = New System.Windows.Forms.DataGridView()
        Me.lblTotStudents = New System.Windows.Forms.Label()
        Me.lblPresentStudents = New System.Windows.Forms.Label()
        Me.lblAbsentStudents = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.cmdExportToExcel = New System.Windows.Forms.Button()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.bwSaveAbsents = New System.ComponentModel.BackgroundWorker()
        Me.bwDeleteAbsents = New System.ComponentModel.BackgroundWorker()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Location = New System.Drawing.Point(12, 12)
        Me.DateTimePicker1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(298, 26)
        Me.DateTimePicker1.TabIndex = 10
        Me.DateTimePicker1.TabStop = False
        Me.DateTimePicker1.Visible = False
        '
        'lblDate
        '
        Me.lblDate.Location = New System.Drawing.Point(12, 15)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(110, 25)
        Me.lblDate.TabIndex = 11
        Me.lblDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPeriod
        '
        Me.lblPeriod.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblPeriod.Location = New System.Drawing.Point(128, 15)
        Me.lblPeriod.Name = "lblPeriod"
        Me.lblPeriod.Size = New System.Drawing.Size(40, 25)
        Me.lblPeriod.TabIndex = 12
        Me.lblPeriod.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lnk_lblTmhmaSyndidaskalia
        '
        Me.lnk_lblTmhmaSyndidaskalia.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lnk_lblTmhmaSyndidaskalia.Location = New System.Drawing.Point(174, 15)
        Me.lnk_lblTmhmaSyndidaskalia.Name = "lnk_lblTmhmaSyndidaskalia"
        Me.lnk_lblTmhmaSyndidaskalia.Size = New System.Drawing.Size(272, 25)
        Me.lnk_lblTmhmaSyndidaskalia.TabIndex = 4
        Me.lnk_lblTmhmaSyndidaskalia.TabStop = True
        Me.lnk_lblTmhmaSyndidaskalia.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'llblAdd
        '
        Me.llblAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.llblAdd.Location = New System.Drawing.Point(452, 15)
        Me.llblAdd.Name = "llblAdd"
        Me.llblAdd.Size = New System.Drawing.Size(320, 25)
        Me.llblAdd.TabIndex = 5
        Me.llblAdd.TabStop = True
        Me.llblAdd.Text = "Προσθήκη Τμήματος/Συνδιδασκαλίας"
        Me.llblAdd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSubject
        '
        Me.lblSubject.Location = New System.Drawing.Point(12, 45)
        Me.lblSubject.Name = "lblSubject"
        Me.lblSubject.Size = New System.Drawing.Size(434, 25)
        Me.lblSubject.TabIndex = 13
        Me.lblSubject.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'llblCovid
        '
        Me.llblCovid.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.llblCovid.Location = New System.Drawing.Point(452, 45)
        Me.llblCovid.Name = "llblCovid"
        Me.llblCovid.Size = New System.Drawing.Size(320, 25)
        Me.llblCovid.TabIndex = 6
        Me.llblCovid.TabStop = True
        Me.llblCovid.Text = "Διαχείριση Covid Test"
        Me.llblCovid.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.llblCovid.Visible = False
        '
        'DataGridView2
        '
        Me.DataGridView2.AllowUserToAddRows = False
        Me.DataGridView2.AllowUserToDeleteRows = False
        Me.DataGridView2.AllowUserToResizeRows = False
        Me.DataGridView2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView2.Location = New System.Drawing.Point(12, 80)
        Me.DataGridView2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DataGridView2.MultiSelect = False
        Me.DataGridView2.Name = "DataGridView2"
        Me.DataGridView2.ReadOnly = True
        Me.DataGridView2.RowHeadersVisible = False
        Me.DataGridView2.Size = New System.Drawing.Size(760, 400)
        Me.DataGridView2.TabIndex = 0
        '
        'lblTotStudents
        '
        Me.lblTotStudents.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTotStudents.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTotStudents.Location = New System.Drawing.Point(12, 495)
        Me.lblTotStudents.Name = "lblTotStudents"
        Me.lblTotStudents.Size = New System.Drawing.Size(60, 25)
        Me.lblTotStudents.TabIndex = 14
        Me.lblTotStudents.Text = "0"
        Me.lblTotStudents.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPresentStudents
        '
        Me.lblPresentStudents.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblPresentStudents.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPresentStudents.ForeColor = System.Drawing.Color.Green
        Me.lblPresentStudents.Location = New System.Drawing.Point(78, 495)
        Me.lblPresentStudents.Name = "lblPresentStudents"
        Me.lblPresentStudents.Size = New System.Drawing.Size(60, 25)
        Me.lblPresentStudents.TabIndex = 15
        Me.lblPresentStudents.Text = "0"
        Me.lblPresentStudents.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAbsentStudents
        '
        Me.lblAbsentStudents.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblAbsentStudents.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAbsentStudents.ForeColor = System.Drawing.Color.Red
        Me.lblAbsentStudents.Location = New System.Drawing.Point(144, 495)
        Me.lblAbsentStudents.Name = "lblAbsentStudents"
        Me.lblAbsentStudents.Size = New System.Drawing.Size(60, 25)
        Me.lblAbsentStudents.TabIndex = 16
        Me.lblAbsentStudents.Text = "0"
        Me.lblAbsentStudents.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label19
        '
        Me.Label19.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label19.BackColor = System.Drawing.Color.BlueViolet
        Me.Label19.ForeColor = System.Drawing.Color.White
        Me.Label19.Location = New System.Drawing.Point(210, 495)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(156, 25)
        Me.Label19.TabIndex = 17
        Me.Label19.Text = "Ληγμένο Covid Test"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label19.Visible = False
        '
        'cmdExportToExcel
        '
        Me.cmdExportToExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExportToExcel.Location = New System.Drawing.Point(372, 490)
        Me.cmdExportToExcel.Name = "cmdExportToExcel"
        Me.cmdExportToExcel.Size = New System.Drawing.Size(156, 35)
        Me.cmdExportToExcel.TabIndex = 3
        Me.cmdExportToExcel.Text = "Εξαγωγή σε Excel"
        Me.cmdExportToExcel.UseVisualStyleBackColor = True
        '
        'cmdPrint
        '
        Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrint.Location = New System.Drawing.Point(534, 490)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(116, 35)
        Me.cmdPrint.TabIndex = 2
        Me.cmdPrint.Text = "Εκτύπωση"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Location = New System.Drawing.Point(656, 490)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(116, 35)
        Me.cmdSave.TabIndex = 1
        Me.cmdSave.Text = "Αποθήκευση"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'bwSaveAbsents
        '
        '
        'bwDeleteAbsents
        '
        '
        'frmSelectAbsentStudents
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 537)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.cmdExportToExcel)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.lblAbsentStudents)
        Me.Controls.Add(Me.lblPresentStudents)
        Me.Controls.Add(Me.lblTotStudents)
        Me.Controls.Add(Me.DataGridView2)
        Me.Controls.Add(Me.llblCovid)
        Me.Controls.Add(Me.lblSubject)
        Me.Controls.Add(Me.llblAdd)
        Me.Controls.Add(Me.lnk_lblTmhmaSyndidaskalia)
        Me.Controls.Add(Me.lblPeriod)
        Me.Controls.Add(Me.lblDate)
        Me.Controls.Add(Me.DateTimePicker1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(600, 400)
        Me.Name = "frmSelectAbsentStudents"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Επιλογή Απόντων Μαθητών"
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
