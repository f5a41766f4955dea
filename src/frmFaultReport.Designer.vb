<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmFaultReport
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblTeacherName = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblSpecialty = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtRoomFullName = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cbRoomCodeName = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cbDeviceType = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtDeviceNameAsReported = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblReportDate = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblSeenDate = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtReportedProblemDescription = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lblResponsibleTeacherName = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.MainMenu_Settings = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainMenu_Settings_DeviceType = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainMenu_Settings_ReportedProblem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainMenu_Settings_AddRoom = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainMenu_MyReports = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainMenu_MyReports_OpenPrintReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainMenu_Print = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainMenu_Print_One = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cbReportedProblem = New System.Windows.Forms.ComboBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnDeleteAll = New System.Windows.Forms.Button()
        Me.btnAddSolution = New System.Windows.Forms.Button()
        Me.dgvSolution = New System.Windows.Forms.DataGridView()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblTimeNeeded = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtMarkedAsFinishedComments = New System.Windows.Forms.TextBox()
        Me.chkMarkedAsFinished = New System.Windows.Forms.CheckBox()
        Me.llblSaveComments = New System.Windows.Forms.LinkLabel()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.dgvSolution, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(135, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Όνομα Καθηγητή:"
        '
        'lblTeacherName
        '
        Me.lblTeacherName.AutoSize = True
        Me.lblTeacherName.Location = New System.Drawing.Point(153, 28)
        Me.lblTeacherName.Name = "lblTeacherName"
        Me.lblTeacherName.Size = New System.Drawing.Size(131, 20)
        Me.lblTeacherName.TabIndex = 1
        Me.lblTeacherName.Text = "Όνομα Καθηγητή"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(53, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(94, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Ειδικότητα:"
        '
        'lblSpecialty
        '
        Me.lblSpecialty.AutoSize = True
        Me.lblSpecialty.Location = New System.Drawing.Point(153, 48)
        Me.lblSpecialty.Name = "lblSpecialty"
        Me.lblSpecialty.Size = New System.Drawing.Size(90, 20)
        Me.lblSpecialty.TabIndex = 3
        Me.lblSpecialty.Text = "Ειδικότητα"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 98)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 20)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Αίθουσα:"
        '
        'txtRoomFullName
        '
        Me.txtRoomFullName.Location = New System.Drawing.Point(91, 95)
        Me.txtRoomFullName.Name = "txtRoomFullName"
        Me.txtRoomFullName.Size = New System.Drawing.Size(240, 26)
        Me.txtRoomFullName.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(337, 98)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(110, 20)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Αρ. Αίθουσας:"
        '
        'cbRoomCodeName
        '
        Me.cbRoomCodeName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbRoomCodeName.FormattingEnabled = True
        Me.cbRoomCodeName.Location = New System.Drawing.Point(453, 95)
        Me.cbRoomCodeName.Name = "cbRoomCodeName"
        Me.cbRoomCodeName.Size = New System.Drawing.Size(182, 28)
        Me.cbRoomCodeName.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 147)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(240, 20)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Τύπος Συσκευής/Προβλήματος:"
        '
        'cbDeviceType
        '
        Me.cbDeviceType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDeviceType.FormattingEnabled = True
        Me.cbDeviceType.Location = New System.Drawing.Point(249, 144)
        Me.cbDeviceType.Name = "cbDeviceType"
        Me.cbDeviceType.Size = New System.Drawing.Size(303, 28)
        Me.cbDeviceType.TabIndex = 9
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(558, 147)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(235, 20)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Όνομα Συσκευής (Όπου ισχύει):"
        '
        'txtDeviceNameAsReported
        '
        Me.txtDeviceNameAsReported.Location = New System.Drawing.Point(799, 144)
        Me.txtDeviceNameAsReported.Name = "txtDeviceNameAsReported"
        Me.txtDeviceNameAsReported.Size = New System.Drawing.Size(303, 26)
        Me.txtDeviceNameAsReported.TabIndex = 11
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(657, 28)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(174, 20)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Ημερομηνία Αναφοράς:"
        '
        'lblReportDate
        '
        Me.lblReportDate.AutoSize = True
        Me.lblReportDate.Location = New System.Drawing.Point(837, 28)
        Me.lblReportDate.Name = "lblReportDate"
        Me.lblReportDate.Size = New System.Drawing.Size(94, 20)
        Me.lblReportDate.TabIndex = 13
        Me.lblReportDate.Text = "Ημερομηνία"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(645, 48)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(186, 20)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Ημερομηνία Παραλαβής:"
        '
        'lblSeenDate
        '
        Me.lblSeenDate.AutoSize = True
        Me.lblSeenDate.Location = New System.Drawing.Point(837, 48)
        Me.lblSeenDate.Name = "lblSeenDate"
        Me.lblSeenDate.Size = New System.Drawing.Size(176, 20)
        Me.lblSeenDate.TabIndex = 15
        Me.lblSeenDate.Text = "Δεν έχει γίνει παραλαβή"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(155, 181)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(88, 20)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "Πρόβλημα:"
        '
        'txtReportedProblemDescription
        '
        Me.txtReportedProblemDescription.Location = New System.Drawing.Point(157, 241)
        Me.txtReportedProblemDescription.Multiline = True
        Me.txtReportedProblemDescription.Name = "txtReportedProblemDescription"
        Me.txtReportedProblemDescription.Size = New System.Drawing.Size(945, 99)
        Me.txtReportedProblemDescription.TabIndex = 17
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(641, 98)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(250, 20)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "Υπεύθυνος Καθηγητής Αίθουσας:"
        '
        'lblResponsibleTeacherName
        '
        Me.lblResponsibleTeacherName.AutoSize = True
        Me.lblResponsibleTeacherName.Location = New System.Drawing.Point(897, 98)
        Me.lblResponsibleTeacherName.Name = "lblResponsibleTeacherName"
        Me.lblResponsibleTeacherName.Size = New System.Drawing.Size(204, 20)
        Me.lblResponsibleTeacherName.TabIndex = 19
        Me.lblResponsibleTeacherName.Text = "Δεν έχει οριστεί υπεύθυνος"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MainMenu_Settings, Me.MainMenu_MyReports, Me.MainMenu_Print})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1123, 29)
        Me.MenuStrip1.TabIndex = 20
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'MainMenu_Settings
        '
        Me.MainMenu_Settings.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MainMenu_Settings_DeviceType, Me.MainMenu_Settings_ReportedProblem, Me.MainMenu_Settings_AddRoom})
        Me.MainMenu_Settings.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.MainMenu_Settings.Name = "MainMenu_Settings"
        Me.MainMenu_Settings.Size = New System.Drawing.Size(86, 25)
        Me.MainMenu_Settings.Text = "&Ρυθμίσεις"
        '
        'MainMenu_Settings_DeviceType
        '
        Me.MainMenu_Settings_DeviceType.Name = "MainMenu_Settings_DeviceType"
        Me.MainMenu_Settings_DeviceType.Size = New System.Drawing.Size(370, 24)
        Me.MainMenu_Settings_DeviceType.Text = "Επεξεργασία Τύπου &Συσκευής"
        '
        'MainMenu_Settings_ReportedProblem
        '
        Me.MainMenu_Settings_ReportedProblem.Name = "MainMenu_Settings_ReportedProblem"
        Me.MainMenu_Settings_ReportedProblem.Size = New System.Drawing.Size(370, 24)
        Me.MainMenu_Settings_ReportedProblem.Text = "Επεξεργασία Λίστας με συχνά &Προβλήματα"
        '
        'MainMenu_Settings_AddRoom
        '
        Me.MainMenu_Settings_AddRoom.Name = "MainMenu_Settings_AddRoom"
        Me.MainMenu_Settings_AddRoom.Size = New System.Drawing.Size(370, 24)
        Me.MainMenu_Settings_AddRoom.Text = "Προσθήκη &Αίθουσας"
        '
        'MainMenu_MyReports
        '
        Me.MainMenu_MyReports.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MainMenu_MyReports_OpenPrintReport})
        Me.MainMenu_MyReports.Name = "MainMenu_MyReports"
        Me.MainMenu_MyReports.Size = New System.Drawing.Size(144, 25)
        Me.MainMenu_MyReports.Text = "&Οι Αναφορές μου"
        '
        'MainMenu_MyReports_OpenPrintReport
        '
        Me.MainMenu_MyReports_OpenPrintReport.Name = "MainMenu_MyReports_OpenPrintReport"
        Me.MainMenu_MyReports_OpenPrintReport.Size = New System.Drawing.Size(294, 26)
        Me.MainMenu_MyReports_OpenPrintReport.Text = "&Άνοιγμα Εκτύπωση Αναφοράς"
        '
        'MainMenu_Print
        '
        Me.MainMenu_Print.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MainMenu_Print_One})
        Me.MainMenu_Print.Name = "MainMenu_Print"
        Me.MainMenu_Print.Size = New System.Drawing.Size(96, 25)
        Me.MainMenu_Print.Text = "&Εκτύπωση"
        Me.MainMenu_Print.Visible = False
        '
        'MainMenu_Print_One
        '
        Me.MainMenu_Print_One.Name = "MainMenu_Print_One"
        Me.MainMenu_Print_One.Size = New System.Drawing.Size(232, 26)
        Me.MainMenu_Print_One.Text = "Εκτύπωση &Αναφοράς"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(154, 218)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(199, 20)
        Me.Label11.TabIndex = 21
        Me.Label11.Text = "Περιγραφή (αν χρειάζεται):"
        '
        'cbReportedProblem
        '
        Me.cbReportedProblem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbReportedProblem.FormattingEnabled = True
        Me.cbReportedProblem.Location = New System.Drawing.Point(249, 178)
        Me.cbReportedProblem.Name = "cbReportedProblem"
        Me.cbReportedProblem.Size = New System.Drawing.Size(853, 28)
        Me.cbReportedProblem.TabIndex = 22
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(963, 560)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(139, 34)
        Me.btnSave.TabIndex = 23
        Me.btnSave.Text = "Αποθήκευση"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit.Location = New System.Drawing.Point(16, 560)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(139, 34)
        Me.btnExit.TabIndex = 24
        Me.btnExit.Text = "Έξοδος"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnDeleteAll
        '
        Me.btnDeleteAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteAll.Location = New System.Drawing.Point(394, 561)
        Me.btnDeleteAll.Name = "btnDeleteAll"
        Me.btnDeleteAll.Size = New System.Drawing.Size(158, 33)
        Me.btnDeleteAll.TabIndex = 25
        Me.btnDeleteAll.Text = "Διαγραφή όλων"
        Me.btnDeleteAll.UseVisualStyleBackColor = True
        '
        'btnAddSolution
        '
        Me.btnAddSolution.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddSolution.Location = New System.Drawing.Point(901, 561)
        Me.btnAddSolution.Name = "btnAddSolution"
        Me.btnAddSolution.Size = New System.Drawing.Size(200, 33)
        Me.btnAddSolution.TabIndex = 26
        Me.btnAddSolution.Text = "Προσθήκη Λύσης"
        Me.btnAddSolution.UseVisualStyleBackColor = True
        '
        'dgvSolution
        '
        Me.dgvSolution.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvSolution.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSolution.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvSolution.Location = New System.Drawing.Point(157, 366)
        Me.dgvSolution.Name = "dgvSolution"
        Me.dgvSolution.Size = New System.Drawing.Size(944, 82)
        Me.dgvSolution.TabIndex = 27
        Me.dgvSolution.Visible = False
        '
        'Label12
        '
        Me.Label12.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(878, 451)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(146, 20)
        Me.Label12.TabIndex = 28
        Me.Label12.Text = "Συνολικός Χρόνος:"
        Me.Label12.Visible = False
        '
        'lblTimeNeeded
        '
        Me.lblTimeNeeded.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTimeNeeded.AutoSize = True
        Me.lblTimeNeeded.Location = New System.Drawing.Point(1030, 451)
        Me.lblTimeNeeded.Name = "lblTimeNeeded"
        Me.lblTimeNeeded.Size = New System.Drawing.Size(71, 20)
        Me.lblTimeNeeded.TabIndex = 29
        Me.lblTimeNeeded.Text = "00:00:00"
        Me.lblTimeNeeded.Visible = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(153, 343)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(437, 20)
        Me.Label13.TabIndex = 21
        Me.Label13.Text = "Ενέργειες που έχουν γίνει για την επίλυση του προβλήματος"
        Me.Label13.Visible = False
        '
        'Label14
        '
        Me.Label14.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(155, 451)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(114, 20)
        Me.Label14.TabIndex = 21
        Me.Label14.Text = "Παρατηρήσεις"
        Me.Label14.Visible = False
        '
        'txtMarkedAsFinishedComments
        '
        Me.txtMarkedAsFinishedComments.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtMarkedAsFinishedComments.Location = New System.Drawing.Point(157, 474)
        Me.txtMarkedAsFinishedComments.Multiline = True
        Me.txtMarkedAsFinishedComments.Name = "txtMarkedAsFinishedComments"
        Me.txtMarkedAsFinishedComments.Size = New System.Drawing.Size(944, 47)
        Me.txtMarkedAsFinishedComments.TabIndex = 30
        Me.txtMarkedAsFinishedComments.Text = "Οι ενέργειες για την επίλυση του προβλήματος συνεχίζονται"
        Me.txtMarkedAsFinishedComments.Visible = False
        '
        'chkMarkedAsFinished
        '
        Me.chkMarkedAsFinished.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkMarkedAsFinished.AutoSize = True
        Me.chkMarkedAsFinished.Location = New System.Drawing.Point(157, 527)
        Me.chkMarkedAsFinished.Name = "chkMarkedAsFinished"
        Me.chkMarkedAsFinished.Size = New System.Drawing.Size(677, 24)
        Me.chkMarkedAsFinished.TabIndex = 31
        Me.chkMarkedAsFinished.Text = "Δεν χρειάζεται ή Δεν μπορούν να γίνουν άλλες ενέργειες για την επίλυση του προβλή" &
    "ματος"
        Me.chkMarkedAsFinished.UseVisualStyleBackColor = True
        Me.chkMarkedAsFinished.Visible = False
        '
        'llblSaveComments
        '
        Me.llblSaveComments.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.llblSaveComments.AutoSize = True
        Me.llblSaveComments.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.llblSaveComments.Location = New System.Drawing.Point(275, 454)
        Me.llblSaveComments.Name = "llblSaveComments"
        Me.llblSaveComments.Size = New System.Drawing.Size(185, 16)
        Me.llblSaveComments.TabIndex = 32
        Me.llblSaveComments.TabStop = True
        Me.llblSaveComments.Text = "(Αποθήκευση Παρατηρήσεων)"
        Me.llblSaveComments.Visible = False
        '
        'frmFaultReport
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnExit
        Me.ClientSize = New System.Drawing.Size(1123, 602)
        Me.Controls.Add(Me.llblSaveComments)
        Me.Controls.Add(Me.chkMarkedAsFinished)
        Me.Controls.Add(Me.txtMarkedAsFinishedComments)
        Me.Controls.Add(Me.lblTimeNeeded)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.dgvSolution)
        Me.Controls.Add(Me.btnAddSolution)
        Me.Controls.Add(Me.btnDeleteAll)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.cbReportedProblem)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.lblResponsibleTeacherName)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtReportedProblemDescription)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.lblSeenDate)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lblReportDate)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtDeviceNameAsReported)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cbDeviceType)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cbRoomCodeName)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtRoomFullName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblSpecialty)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblTeacherName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmFaultReport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Αναφορά Βλάβης"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.dgvSolution, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents lblTeacherName As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents lblSpecialty As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents txtRoomFullName As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents cbRoomCodeName As ComboBox
    Friend WithEvents Label5 As Label
    Friend WithEvents cbDeviceType As ComboBox
    Friend WithEvents Label6 As Label
    Friend WithEvents txtDeviceNameAsReported As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents lblReportDate As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents lblSeenDate As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents txtReportedProblemDescription As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents lblResponsibleTeacherName As Label
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents MainMenu_Settings As ToolStripMenuItem
    Friend WithEvents MainMenu_Settings_DeviceType As ToolStripMenuItem
    Friend WithEvents MainMenu_Settings_ReportedProblem As ToolStripMenuItem
    Friend WithEvents Label11 As Label
    Friend WithEvents cbReportedProblem As ComboBox
    Friend WithEvents btnSave As Button
    Friend WithEvents btnExit As Button
    Friend WithEvents btnDeleteAll As Button
    Friend WithEvents btnAddSolution As Button
    Friend WithEvents dgvSolution As DataGridView
    Friend WithEvents MainMenu_MyReports As ToolStripMenuItem
    Friend WithEvents MainMenu_MyReports_OpenPrintReport As ToolStripMenuItem
    Friend WithEvents Label12 As Label
    Friend WithEvents lblTimeNeeded As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents txtMarkedAsFinishedComments As TextBox
    Friend WithEvents chkMarkedAsFinished As CheckBox
    Friend WithEvents llblSaveComments As LinkLabel
    Friend WithEvents MainMenu_Print As ToolStripMenuItem
    Friend WithEvents MainMenu_Print_One As ToolStripMenuItem
    Friend WithEvents MainMenu_Settings_AddRoom As ToolStripMenuItem
End Class
