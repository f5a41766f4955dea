<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmClassTotals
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
        Me.lblClass = New System.Windows.Forms.Label()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.cmdTotals = New System.Windows.Forms.Button()
        Me.pbClassTotals = New System.Windows.Forms.ProgressBar()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.dtpTo = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.rbWeek = New System.Windows.Forms.RadioButton()
        Me.rbDates = New System.Windows.Forms.RadioButton()
        Me.cmdExport2Excel = New System.Windows.Forms.Button()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.cmdPrev = New System.Windows.Forms.Button()
        Me.cmdNext = New System.Windows.Forms.Button()
        Me.cmdCurr = New System.Windows.Forms.Button()
        Me.cmdYearTotals = New System.Windows.Forms.Button()
        Me.lblDelay2Count = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 14)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Τμήμα:"
        '
        'lblClass
        '
        Me.lblClass.AutoSize = True
        Me.lblClass.Location = New System.Drawing.Point(88, 14)
        Me.lblClass.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblClass.Name = "lblClass"
        Me.lblClass.Size = New System.Drawing.Size(38, 20)
        Me.lblClass.TabIndex = 1
        Me.lblClass.Text = "Α00"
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
        Me.DataGridView1.Location = New System.Drawing.Point(16, 106)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DataGridView1.Name = "DataGridView1"
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Bisque
        Me.DataGridView1.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridView1.Size = New System.Drawing.Size(1333, 560)
        Me.DataGridView1.TabIndex = 2
        '
        'cmdTotals
        '
        Me.cmdTotals.Location = New System.Drawing.Point(22, 48)
        Me.cmdTotals.Name = "cmdTotals"
        Me.cmdTotals.Size = New System.Drawing.Size(186, 50)
        Me.cmdTotals.TabIndex = 3
        Me.cmdTotals.Text = "Σύνολα ανα Μάθημα"
        Me.cmdTotals.UseVisualStyleBackColor = True
        '
        'pbClassTotals
        '
        Me.pbClassTotals.Location = New System.Drawing.Point(49, 106)
        Me.pbClassTotals.Name = "pbClassTotals"
        Me.pbClassTotals.Size = New System.Drawing.Size(1269, 23)
        Me.pbClassTotals.TabIndex = 4
        '
        'dtpFrom
        '
        Me.dtpFrom.Location = New System.Drawing.Point(660, 43)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(330, 26)
        Me.dtpFrom.TabIndex = 5
        '
        'dtpTo
        '
        Me.dtpTo.Location = New System.Drawing.Point(1019, 43)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(330, 26)
        Me.dtpTo.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(656, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(42, 20)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Από:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(1015, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(54, 20)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Μέχρι:"
        '
        'rbWeek
        '
        Me.rbWeek.AutoSize = True
        Me.rbWeek.Checked = True
        Me.rbWeek.Location = New System.Drawing.Point(524, 14)
        Me.rbWeek.Name = "rbWeek"
        Me.rbWeek.Size = New System.Drawing.Size(101, 24)
        Me.rbWeek.TabIndex = 9
        Me.rbWeek.TabStop = True
        Me.rbWeek.Text = "Εβδομάδα"
        Me.rbWeek.UseVisualStyleBackColor = True
        '
        'rbDates
        '
        Me.rbDates.AutoSize = True
        Me.rbDates.Location = New System.Drawing.Point(524, 46)
        Me.rbDates.Name = "rbDates"
        Me.rbDates.Size = New System.Drawing.Size(120, 24)
        Me.rbDates.TabIndex = 10
        Me.rbDates.Text = "Ημερομηνίες"
        Me.rbDates.UseVisualStyleBackColor = True
        '
        'cmdExport2Excel
        '
        Me.cmdExport2Excel.Location = New System.Drawing.Point(409, 48)
        Me.cmdExport2Excel.Name = "cmdExport2Excel"
        Me.cmdExport2Excel.Size = New System.Drawing.Size(109, 50)
        Me.cmdExport2Excel.TabIndex = 11
        Me.cmdExport2Excel.Text = "Εξαγωγή σε Excel"
        Me.cmdExport2Excel.UseVisualStyleBackColor = True
        '
        'cmdPrint
        '
        Me.cmdPrint.Location = New System.Drawing.Point(214, 8)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(189, 33)
        Me.cmdPrint.TabIndex = 12
        Me.cmdPrint.Text = "Εκτύπωση"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cmdPrev
        '
        Me.cmdPrev.Location = New System.Drawing.Point(704, 11)
        Me.cmdPrev.Name = "cmdPrev"
        Me.cmdPrev.Size = New System.Drawing.Size(36, 27)
        Me.cmdPrev.TabIndex = 13
        Me.cmdPrev.Text = "<<"
        Me.cmdPrev.UseVisualStyleBackColor = True
        '
        'cmdNext
        '
        Me.cmdNext.Location = New System.Drawing.Point(952, 11)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(36, 27)
        Me.cmdNext.TabIndex = 14
        Me.cmdNext.Text = ">>"
        Me.cmdNext.UseVisualStyleBackColor = True
        '
        'cmdCurr
        '
        Me.cmdCurr.Location = New System.Drawing.Point(746, 11)
        Me.cmdCurr.Name = "cmdCurr"
        Me.cmdCurr.Size = New System.Drawing.Size(200, 27)
        Me.cmdCurr.TabIndex = 15
        Me.cmdCurr.Text = "Τρέχουσα Εβδομάδα"
        Me.cmdCurr.UseVisualStyleBackColor = True
        '
        'cmdYearTotals
        '
        Me.cmdYearTotals.Location = New System.Drawing.Point(214, 48)
        Me.cmdYearTotals.Name = "cmdYearTotals"
        Me.cmdYearTotals.Size = New System.Drawing.Size(189, 50)
        Me.cmdYearTotals.TabIndex = 16
        Me.cmdYearTotals.Text = "Εκτύπωση Συνόλου Απουσιών Περιόδου"
        Me.cmdYearTotals.UseVisualStyleBackColor = True
        '
        'lblDelay2Count
        '
        Me.lblDelay2Count.AutoSize = True
        Me.lblDelay2Count.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblDelay2Count.ForeColor = System.Drawing.Color.Red
        Me.lblDelay2Count.Location = New System.Drawing.Point(524, 78)
        Me.lblDelay2Count.Name = "lblDelay2Count"
        Me.lblDelay2Count.Size = New System.Drawing.Size(809, 17)
        Me.lblDelay2Count.TabIndex = 17
        Me.lblDelay2Count.Text = "Δεν εμφανίζονται και δεν υπολογίζονται στο άθροισμα οι καθυστερήσεις που είναι κά" & _
    "τω από το όριο που τέθηκε από το σχολείο"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 671)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(243, 20)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "ΣΑ: Άθροισμα απουσιών και ΚΑΟ."
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(261, 671)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(274, 20)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = "ΚΑΟ: Καθυστερήσεις Άνω του Ορίου."
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(541, 671)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(283, 20)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "ΚΚΟ: Καθυστερήσεις Κάτω του Ορίου."
        '
        'frmClassTotals
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1362, 693)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblDelay2Count)
        Me.Controls.Add(Me.cmdYearTotals)
        Me.Controls.Add(Me.cmdCurr)
        Me.Controls.Add(Me.cmdNext)
        Me.Controls.Add(Me.cmdPrev)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.cmdExport2Excel)
        Me.Controls.Add(Me.rbDates)
        Me.Controls.Add(Me.rbWeek)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.dtpTo)
        Me.Controls.Add(Me.dtpFrom)
        Me.Controls.Add(Me.pbClassTotals)
        Me.Controls.Add(Me.cmdTotals)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.lblClass)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmClassTotals"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Σύνολο Τμήματος"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblClass As System.Windows.Forms.Label
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents cmdTotals As System.Windows.Forms.Button
    Friend WithEvents pbClassTotals As System.Windows.Forms.ProgressBar
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents rbWeek As System.Windows.Forms.RadioButton
    Friend WithEvents rbDates As System.Windows.Forms.RadioButton
    Friend WithEvents cmdExport2Excel As System.Windows.Forms.Button
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents cmdPrev As System.Windows.Forms.Button
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents cmdCurr As System.Windows.Forms.Button
    Friend WithEvents cmdYearTotals As System.Windows.Forms.Button
    Friend WithEvents lblDelay2Count As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label

End Class
