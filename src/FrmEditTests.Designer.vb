<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEditTests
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
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.dgvEditTests = New System.Windows.Forms.DataGridView()
        Me.cmdDeleteTest = New System.Windows.Forms.Button()
        Me.cmdExport2Excel = New System.Windows.Forms.Button()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.dtpTo = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbShowAllTeachers = New System.Windows.Forms.CheckBox()
        Me.cmbSubject = New System.Windows.Forms.ComboBox()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.cbShowTestsByDate = New System.Windows.Forms.CheckBox()
        Me.dtpTestDate = New System.Windows.Forms.DateTimePicker()
        Me.cmbClasses = New System.Windows.Forms.ComboBox()
        Me.cbShowTestsByClass = New System.Windows.Forms.CheckBox()
        Me.chkShowOnlyNoTest = New System.Windows.Forms.CheckBox()
        Me.cmdAddGrades = New System.Windows.Forms.Button()
        Me.chkViewAllNotReturned = New System.Windows.Forms.CheckBox()
        CType(Me.dgvEditTests, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvEditTests
        '
        Me.dgvEditTests.AllowUserToAddRows = False
        Me.dgvEditTests.AllowUserToDeleteRows = False
        DataGridViewCellStyle9.BackColor = System.Drawing.Color.Beige
        Me.dgvEditTests.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle9
        Me.dgvEditTests.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvEditTests.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEditTests.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvEditTests.Location = New System.Drawing.Point(18, 37)
        Me.dgvEditTests.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dgvEditTests.Name = "dgvEditTests"
        DataGridViewCellStyle10.BackColor = System.Drawing.Color.Bisque
        Me.dgvEditTests.RowsDefaultCellStyle = DataGridViewCellStyle10
        Me.dgvEditTests.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvEditTests.Size = New System.Drawing.Size(951, 351)
        Me.dgvEditTests.TabIndex = 0
        '
        'cmdDeleteTest
        '
        Me.cmdDeleteTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdDeleteTest.Enabled = False
        Me.cmdDeleteTest.Location = New System.Drawing.Point(18, 428)
        Me.cmdDeleteTest.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdDeleteTest.Name = "cmdDeleteTest"
        Me.cmdDeleteTest.Size = New System.Drawing.Size(334, 69)
        Me.cmdDeleteTest.TabIndex = 1
        Me.cmdDeleteTest.Text = "Διαγραφή Επιλεγμένου Διαγωνίσματος"
        Me.cmdDeleteTest.UseVisualStyleBackColor = True
        '
        'cmdExport2Excel
        '
        Me.cmdExport2Excel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExport2Excel.Location = New System.Drawing.Point(813, 430)
        Me.cmdExport2Excel.Name = "cmdExport2Excel"
        Me.cmdExport2Excel.Size = New System.Drawing.Size(156, 69)
        Me.cmdExport2Excel.TabIndex = 2
        Me.cmdExport2Excel.Text = "Εξαγωγή σε Excel"
        Me.cmdExport2Excel.UseVisualStyleBackColor = True
        '
        'dtpFrom
        '
        Me.dtpFrom.Location = New System.Drawing.Point(62, 4)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(312, 26)
        Me.dtpFrom.TabIndex = 3
        '
        'dtpTo
        '
        Me.dtpTo.Location = New System.Drawing.Point(480, 4)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(312, 26)
        Me.dtpTo.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(42, 20)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Από:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(420, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 20)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Μέχρι:"
        '
        'cbShowAllTeachers
        '
        Me.cbShowAllTeachers.AutoSize = True
        Me.cbShowAllTeachers.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbShowAllTeachers.Location = New System.Drawing.Point(164, 39)
        Me.cbShowAllTeachers.Name = "cbShowAllTeachers"
        Me.cbShowAllTeachers.Size = New System.Drawing.Size(310, 24)
        Me.cbShowAllTeachers.TabIndex = 7
        Me.cbShowAllTeachers.Text = "Εμφάνιση Διαγωνισμάτων για το μάθημα:"
        Me.cbShowAllTeachers.UseVisualStyleBackColor = True
        Me.cbShowAllTeachers.Visible = False
        '
        'cmbSubject
        '
        Me.cmbSubject.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cmbSubject.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbSubject.FormattingEnabled = True
        Me.cmbSubject.Location = New System.Drawing.Point(480, 35)
        Me.cmbSubject.Name = "cmbSubject"
        Me.cmbSubject.Size = New System.Drawing.Size(312, 28)
        Me.cmbSubject.TabIndex = 8
        Me.cmbSubject.Visible = False
        '
        'cmdPrint
        '
        Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrint.Location = New System.Drawing.Point(669, 430)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(138, 67)
        Me.cmdPrint.TabIndex = 9
        Me.cmdPrint.Text = "Εκτύπωση"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cbShowTestsByDate
        '
        Me.cbShowTestsByDate.AutoSize = True
        Me.cbShowTestsByDate.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbShowTestsByDate.Location = New System.Drawing.Point(92, 69)
        Me.cbShowTestsByDate.Name = "cbShowTestsByDate"
        Me.cbShowTestsByDate.Size = New System.Drawing.Size(382, 24)
        Me.cbShowTestsByDate.TabIndex = 10
        Me.cbShowTestsByDate.Text = "Εμφάνιση Διαγωνισμάτων που θα διεξαχθούν τη(ν):"
        Me.cbShowTestsByDate.UseVisualStyleBackColor = True
        Me.cbShowTestsByDate.Visible = False
        '
        'dtpTestDate
        '
        Me.dtpTestDate.Enabled = False
        Me.dtpTestDate.Location = New System.Drawing.Point(480, 69)
        Me.dtpTestDate.Name = "dtpTestDate"
        Me.dtpTestDate.Size = New System.Drawing.Size(312, 26)
        Me.dtpTestDate.TabIndex = 11
        Me.dtpTestDate.Visible = False
        '
        'cmbClasses
        '
        Me.cmbClasses.FormattingEnabled = True
        Me.cmbClasses.Location = New System.Drawing.Point(480, 113)
        Me.cmbClasses.Name = "cmbClasses"
        Me.cmbClasses.Size = New System.Drawing.Size(152, 28)
        Me.cmbClasses.TabIndex = 12
        Me.cmbClasses.Visible = False
        '
        'cbShowTestsByClass
        '
        Me.cbShowTestsByClass.AutoSize = True
        Me.cbShowTestsByClass.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbShowTestsByClass.Location = New System.Drawing.Point(131, 113)
        Me.cbShowTestsByClass.Name = "cbShowTestsByClass"
        Me.cbShowTestsByClass.Size = New System.Drawing.Size(343, 24)
        Me.cbShowTestsByClass.TabIndex = 13
        Me.cbShowTestsByClass.Text = "Ενημέρωση για Διαγωνίσματα του τμήματος:"
        Me.cbShowTestsByClass.UseVisualStyleBackColor = True
        Me.cbShowTestsByClass.Visible = False
        '
        'chkShowOnlyNoTest
        '
        Me.chkShowOnlyNoTest.Location = New System.Drawing.Point(638, 101)
        Me.chkShowOnlyNoTest.Name = "chkShowOnlyNoTest"
        Me.chkShowOnlyNoTest.Size = New System.Drawing.Size(274, 49)
        Me.chkShowOnlyNoTest.TabIndex = 14
        Me.chkShowOnlyNoTest.Text = "εμφάνιση μόνο μαθημάτων στα οποία δεν έχει δηλωθεί διαγώνισμα"
        Me.chkShowOnlyNoTest.UseVisualStyleBackColor = True
        Me.chkShowOnlyNoTest.Visible = False
        '
        'cmdAddGrades
        '
        Me.cmdAddGrades.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAddGrades.Enabled = False
        Me.cmdAddGrades.Location = New System.Drawing.Point(480, 430)
        Me.cmdAddGrades.Name = "cmdAddGrades"
        Me.cmdAddGrades.Size = New System.Drawing.Size(183, 67)
        Me.cmdAddGrades.TabIndex = 15
        Me.cmdAddGrades.Text = "Καταχώρηση Βαθμ./Ημ. Επιστροφής"
        Me.cmdAddGrades.UseVisualStyleBackColor = True
        '
        'chkViewAllNotReturned
        '
        Me.chkViewAllNotReturned.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkViewAllNotReturned.AutoSize = True
        Me.chkViewAllNotReturned.Location = New System.Drawing.Point(18, 396)
        Me.chkViewAllNotReturned.Name = "chkViewAllNotReturned"
        Me.chkViewAllNotReturned.Size = New System.Drawing.Size(653, 24)
        Me.chkViewAllNotReturned.TabIndex = 16
        Me.chkViewAllNotReturned.Text = "Να εμφανίζονται μόνο διαγωνίσματα για τα οποία ΔΕΝ έχει καταχωρηθεί Ημ. Επιστροφ" & _
            "ής"
        Me.chkViewAllNotReturned.UseVisualStyleBackColor = True
        '
        'FrmEditTests
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(987, 511)
        Me.Controls.Add(Me.chkViewAllNotReturned)
        Me.Controls.Add(Me.cmdAddGrades)
        Me.Controls.Add(Me.chkShowOnlyNoTest)
        Me.Controls.Add(Me.cbShowTestsByClass)
        Me.Controls.Add(Me.cmbClasses)
        Me.Controls.Add(Me.dtpTestDate)
        Me.Controls.Add(Me.cbShowTestsByDate)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.cmbSubject)
        Me.Controls.Add(Me.cbShowAllTeachers)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dtpTo)
        Me.Controls.Add(Me.dtpFrom)
        Me.Controls.Add(Me.cmdExport2Excel)
        Me.Controls.Add(Me.cmdDeleteTest)
        Me.Controls.Add(Me.dgvEditTests)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MinimumSize = New System.Drawing.Size(1003, 549)
        Me.Name = "FrmEditTests"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Επεξεργασία Διαγωνισμάτων"
        CType(Me.dgvEditTests, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvEditTests As System.Windows.Forms.DataGridView
    Friend WithEvents cmdDeleteTest As System.Windows.Forms.Button
    Friend WithEvents cmdExport2Excel As System.Windows.Forms.Button
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbShowAllTeachers As System.Windows.Forms.CheckBox
    Friend WithEvents cmbSubject As System.Windows.Forms.ComboBox
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents cbShowTestsByDate As System.Windows.Forms.CheckBox
    Friend WithEvents dtpTestDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents cmbClasses As System.Windows.Forms.ComboBox
    Friend WithEvents cbShowTestsByClass As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowOnlyNoTest As System.Windows.Forms.CheckBox
    Friend WithEvents cmdAddGrades As System.Windows.Forms.Button
    Friend WithEvents chkViewAllNotReturned As System.Windows.Forms.CheckBox
End Class
