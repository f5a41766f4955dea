<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmReport_SMS
    Inherits System.Windows.Forms.Form

    Public _Date2Display As Date = GetDateTimeFromSQLServer()

    Public Sub New()
        InitializeComponent()
    End Sub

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
        Me.dtpTotals = New System.Windows.Forms.DateTimePicker()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.chkShowExcusePermit = New System.Windows.Forms.CheckBox()
        Me.chkAtleastOneAb = New System.Windows.Forms.CheckBox()
        Me.lblErrorPr = New System.Windows.Forms.Label()
        Me.lblErrorAb = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.chkAtleastOnePr = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtPrForPeriod = New System.Windows.Forms.TextBox()
        Me.txtAbForPeriod = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.lblErrorDel = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtDelForPeriod = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.dgvTotals = New System.Windows.Forms.DataGridView()
        Me.cmdSMSPreview = New System.Windows.Forms.Button()
        Me.btnSMS1per = New System.Windows.Forms.Button()
        Me.btnSMSDELAY1per = New System.Windows.Forms.Button()
        Me.btnAbsence = New System.Windows.Forms.Button()
        Me.cmdExport2Excel = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblTotStudents = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lblTotAbscents = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.dgvTotals, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dtpTotals
        '
        Me.dtpTotals.Location = New System.Drawing.Point(12, 12)
        Me.dtpTotals.Name = "dtpTotals"
        Me.dtpTotals.Size = New System.Drawing.Size(308, 26)
        Me.dtpTotals.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 44)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(910, 213)
        Me.TabControl1.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.chkShowExcusePermit)
        Me.TabPage1.Controls.Add(Me.chkAtleastOneAb)
        Me.TabPage1.Controls.Add(Me.lblErrorPr)
        Me.TabPage1.Controls.Add(Me.lblErrorAb)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.chkAtleastOnePr)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.txtPrForPeriod)
        Me.TabPage1.Controls.Add(Me.txtAbForPeriod)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Location = New System.Drawing.Point(4, 29)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(902, 180)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Απουσίες"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'chkShowExcusePermit
        '
        Me.chkShowExcusePermit.AutoSize = True
        Me.chkShowExcusePermit.Location = New System.Drawing.Point(126, 130)
        Me.chkShowExcusePermit.Name = "chkShowExcusePermit"
        Me.chkShowExcusePermit.Size = New System.Drawing.Size(501, 24)
        Me.chkShowExcusePermit.TabIndex = 10
        Me.chkShowExcusePermit.Text = "Να εμφανίζονται και οι μαθητές που απουσιάζουν με άδεια εξόδου"
        Me.chkShowExcusePermit.UseVisualStyleBackColor = True
        '
        'chkAtleastOneAb
        '
        Me.chkAtleastOneAb.AutoSize = True
        Me.chkAtleastOneAb.Location = New System.Drawing.Point(126, 100)
        Me.chkAtleastOneAb.Name = "chkAtleastOneAb"
        Me.chkAtleastOneAb.Size = New System.Drawing.Size(530, 24)
        Me.chkAtleastOneAb.TabIndex = 9
        Me.chkAtleastOneAb.Text = "Απουσίασαν 1 ή περισσότερες περιόδους κατά τη διάρκεια της μέρας."
        Me.chkAtleastOneAb.UseVisualStyleBackColor = True
        '
        'lblErrorPr
        '
        Me.lblErrorPr.AutoSize = True
        Me.lblErrorPr.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblErrorPr.ForeColor = System.Drawing.Color.Red
        Me.lblErrorPr.Location = New System.Drawing.Point(541, 44)
        Me.lblErrorPr.Name = "lblErrorPr"
        Me.lblErrorPr.Size = New System.Drawing.Size(200, 15)
        Me.lblErrorPr.TabIndex = 8
        Me.lblErrorPr.Text = "Σφάλμα: Μή αποδεκτή καταχώρηση"
        Me.lblErrorPr.Visible = False
        '
        'lblErrorAb
        '
        Me.lblErrorAb.AutoSize = True
        Me.lblErrorAb.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblErrorAb.ForeColor = System.Drawing.Color.Red
        Me.lblErrorAb.Location = New System.Drawing.Point(489, 12)
        Me.lblErrorAb.Name = "lblErrorAb"
        Me.lblErrorAb.Size = New System.Drawing.Size(200, 15)
        Me.lblErrorAb.TabIndex = 8
        Me.lblErrorAb.Text = "Σφάλμα: Μή αποδεκτή καταχώρηση"
        Me.lblErrorAb.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 9)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(110, 20)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Μαθητές που:"
        '
        'chkAtleastOnePr
        '
        Me.chkAtleastOnePr.AutoSize = True
        Me.chkAtleastOnePr.Location = New System.Drawing.Point(126, 70)
        Me.chkAtleastOnePr.Name = "chkAtleastOnePr"
        Me.chkAtleastOnePr.Size = New System.Drawing.Size(493, 24)
        Me.chkAtleastOnePr.TabIndex = 4
        Me.chkAtleastOnePr.Text = "ΚΑΙ έχουν τουλάχιστον μία παρουσία κατά τη διάρκεια της μέρας"
        Me.chkAtleastOnePr.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label3.Location = New System.Drawing.Point(7, 157)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(536, 15)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "*Συμπληρώστε τις περιόδους χωρισμένες με παύλα (-) ή κόμμα (,). Παράδειγμα: 1-5 ή" &
    " 1,3,5 ή 1-3,6"
        '
        'txtPrForPeriod
        '
        Me.txtPrForPeriod.Location = New System.Drawing.Point(422, 38)
        Me.txtPrForPeriod.Name = "txtPrForPeriod"
        Me.txtPrForPeriod.Size = New System.Drawing.Size(100, 26)
        Me.txtPrForPeriod.TabIndex = 2
        '
        'txtAbForPeriod
        '
        Me.txtAbForPeriod.Location = New System.Drawing.Point(370, 6)
        Me.txtAbForPeriod.Name = "txtAbForPeriod"
        Me.txtAbForPeriod.Size = New System.Drawing.Size(100, 26)
        Me.txtAbForPeriod.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(122, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(294, 20)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "ΚΑΙ ήταν παρόντες κατά τις περιόδους:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(122, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(242, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Απουσίασαν κατά τις περιόδους:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(468, 3)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(15, 20)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "*"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(520, 36)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(15, 20)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "*"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lblErrorDel)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.txtDelForPeriod)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Location = New System.Drawing.Point(4, 29)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(902, 180)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Καθυστερήσεις"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'lblErrorDel
        '
        Me.lblErrorDel.AutoSize = True
        Me.lblErrorDel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblErrorDel.ForeColor = System.Drawing.Color.Red
        Me.lblErrorDel.Location = New System.Drawing.Point(655, 12)
        Me.lblErrorDel.Name = "lblErrorDel"
        Me.lblErrorDel.Size = New System.Drawing.Size(200, 15)
        Me.lblErrorDel.TabIndex = 13
        Me.lblErrorDel.Text = "Σφάλμα: Μή αποδεκτή καταχώρηση"
        Me.lblErrorDel.Visible = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 9)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(110, 20)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "Μαθητές που:"
        '
        'txtDelForPeriod
        '
        Me.txtDelForPeriod.Location = New System.Drawing.Point(536, 6)
        Me.txtDelForPeriod.Name = "txtDelForPeriod"
        Me.txtDelForPeriod.Size = New System.Drawing.Size(100, 26)
        Me.txtDelForPeriod.TabIndex = 10
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(122, 9)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(408, 20)
        Me.Label9.TabIndex = 9
        Me.Label9.Text = "Καθυστέρησαν να μπουν στην τάξη κατά τις περιόδους:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(634, 3)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(15, 20)
        Me.Label10.TabIndex = 11
        Me.Label10.Text = "*"
        '
        'dgvTotals
        '
        Me.dgvTotals.AllowUserToAddRows = False
        Me.dgvTotals.AllowUserToDeleteRows = False
        Me.dgvTotals.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Beige
        Me.dgvTotals.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvTotals.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvTotals.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTotals.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvTotals.Location = New System.Drawing.Point(12, 293)
        Me.dgvTotals.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.dgvTotals.Name = "dgvTotals"
        Me.dgvTotals.RowHeadersVisible = False
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Bisque
        Me.dgvTotals.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvTotals.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvTotals.Size = New System.Drawing.Size(906, 39)
        Me.dgvTotals.TabIndex = 24
        '
        'cmdSMSPreview
        '
        Me.cmdSMSPreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSMSPreview.Location = New System.Drawing.Point(690, 341)
        Me.cmdSMSPreview.Name = "cmdSMSPreview"
        Me.cmdSMSPreview.Size = New System.Drawing.Size(228, 42)
        Me.cmdSMSPreview.TabIndex = 25
        Me.cmdSMSPreview.Text = "Προεπισκόπηση SMS"
        Me.cmdSMSPreview.UseVisualStyleBackColor = True
        '
        'btnSMS1per
        '
        Me.btnSMS1per.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSMS1per.Location = New System.Drawing.Point(12, 341)
        Me.btnSMS1per.Name = "btnSMS1per"
        Me.btnSMS1per.Size = New System.Drawing.Size(193, 42)
        Me.btnSMS1per.TabIndex = 26
        Me.btnSMS1per.Text = "Απουσία 1ης Περιόδου"
        Me.btnSMS1per.UseVisualStyleBackColor = True
        Me.btnSMS1per.Visible = False
        '
        'btnSMSDELAY1per
        '
        Me.btnSMSDELAY1per.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSMSDELAY1per.Location = New System.Drawing.Point(211, 341)
        Me.btnSMSDELAY1per.Name = "btnSMSDELAY1per"
        Me.btnSMSDELAY1per.Size = New System.Drawing.Size(221, 42)
        Me.btnSMSDELAY1per.TabIndex = 26
        Me.btnSMSDELAY1per.Text = "Καθυστέρηση 1ης Περιόδου"
        Me.btnSMSDELAY1per.UseVisualStyleBackColor = True
        Me.btnSMSDELAY1per.Visible = False
        '
        'btnAbsence
        '
        Me.btnAbsence.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAbsence.Location = New System.Drawing.Point(438, 341)
        Me.btnAbsence.Name = "btnAbsence"
        Me.btnAbsence.Size = New System.Drawing.Size(221, 42)
        Me.btnAbsence.TabIndex = 26
        Me.btnAbsence.Text = "Απουσίες ημέρας"
        Me.btnAbsence.UseVisualStyleBackColor = True
        Me.btnAbsence.Visible = False
        '
        'cmdExport2Excel
        '
        Me.cmdExport2Excel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdExport2Excel.Location = New System.Drawing.Point(487, 342)
        Me.cmdExport2Excel.Name = "cmdExport2Excel"
        Me.cmdExport2Excel.Size = New System.Drawing.Size(197, 41)
        Me.cmdExport2Excel.TabIndex = 27
        Me.cmdExport2Excel.Text = "Εξαγωγή σε Excel"
        Me.cmdExport2Excel.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 260)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(201, 20)
        Me.Label7.TabIndex = 28
        Me.Label7.Text = "Σύνολο Απόντων Μαθητών:"
        '
        'lblTotStudents
        '
        Me.lblTotStudents.AutoSize = True
        Me.lblTotStudents.Location = New System.Drawing.Point(219, 260)
        Me.lblTotStudents.Name = "lblTotStudents"
        Me.lblTotStudents.Size = New System.Drawing.Size(18, 20)
        Me.lblTotStudents.TabIndex = 29
        Me.lblTotStudents.Text = "0"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(686, 260)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(138, 20)
        Me.Label11.TabIndex = 30
        Me.Label11.Text = "Σύνολο Απουσιών:"
        '
        'lblTotAbscents
        '
        Me.lblTotAbscents.AutoSize = True
        Me.lblTotAbscents.Location = New System.Drawing.Point(830, 260)
        Me.lblTotAbscents.Name = "lblTotAbscents"
        Me.lblTotAbscents.Size = New System.Drawing.Size(18, 20)
        Me.lblTotAbscents.TabIndex = 31
        Me.lblTotAbscents.Text = "0"
        '
        'frmReport_SMS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(965, 395)
        Me.Controls.Add(Me.lblTotAbscents)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.lblTotStudents)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.cmdExport2Excel)
        Me.Controls.Add(Me.btnAbsence)
        Me.Controls.Add(Me.btnSMSDELAY1per)
        Me.Controls.Add(Me.btnSMS1per)
        Me.Controls.Add(Me.cmdSMSPreview)
        Me.Controls.Add(Me.dgvTotals)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.dtpTotals)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmReport_SMS"
        Me.Text = "Αποστολή SMS για απουσίες ημέρας"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.dgvTotals, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dtpTotals As DateTimePicker
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents Label6 As Label
    Friend WithEvents chkAtleastOnePr As CheckBox
    Friend WithEvents Label3 As Label
    Friend WithEvents txtPrForPeriod As TextBox
    Friend WithEvents txtAbForPeriod As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents dgvTotals As DataGridView
    Friend WithEvents lblErrorPr As Label
    Friend WithEvents lblErrorAb As Label
    Friend WithEvents cmdSMSPreview As Button
    Friend WithEvents lblErrorDel As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents txtDelForPeriod As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents chkAtleastOneAb As CheckBox
    Friend WithEvents btnSMS1per As Button
    Friend WithEvents btnSMSDELAY1per As Button
    Friend WithEvents btnAbsence As Button
    Friend WithEvents cmdExport2Excel As Button
    Friend WithEvents chkShowExcusePermit As CheckBox
    Friend WithEvents Label7 As Label
    Friend WithEvents lblTotStudents As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents lblTotAbscents As Label
End Class
