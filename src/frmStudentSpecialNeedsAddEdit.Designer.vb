<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStudentSpecialNeedsAddEdit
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
        Me.txtAM = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblLastName = New System.Windows.Forms.Label()
        Me.lblFirstName = New System.Windows.Forms.Label()
        Me.lblClass = New System.Windows.Forms.Label()
        Me.lblOMPKat = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblID = New System.Windows.Forms.Label()
        Me.cbSex = New System.Windows.Forms.ComboBox()
        Me.txtID = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtFileID = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtDieykolynseis = New System.Windows.Forms.TextBox()
        Me.btnDiefkolinsisDrop = New System.Windows.Forms.Button()
        Me.lvDiefkolynseis = New System.Windows.Forms.ListView()
        Me.txtProblems = New System.Windows.Forms.TextBox()
        Me.btnProblemsDrop = New System.Windows.Forms.Button()
        Me.lvProblems = New System.Windows.Forms.ListView()
        Me.txtApallages = New System.Windows.Forms.TextBox()
        Me.btnApallagesDrop = New System.Windows.Forms.Button()
        Me.lvApallages = New System.Windows.Forms.ListView()
        Me.lvCategory = New System.Windows.Forms.ListView()
        Me.btnCategoryDrop = New System.Windows.Forms.Button()
        Me.txtCategory = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tcExtraSettings = New System.Windows.Forms.TabControl()
        Me.tpHome = New System.Windows.Forms.TabPage()
        Me.cbHomeHomeTeacher = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.btnAddEditHomeTeachers = New System.Windows.Forms.Button()
        Me.lblHomeSummary = New System.Windows.Forms.Label()
        Me.btnHomeDelete = New System.Windows.Forms.Button()
        Me.btnAddHomeSubject = New System.Windows.Forms.Button()
        Me.lvHome = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.txtHomePeriods = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.cbHomeSubject = New System.Windows.Forms.ComboBox()
        Me.tpMagnify = New System.Windows.Forms.TabPage()
        Me.lblMagnifySummary = New System.Windows.Forms.Label()
        Me.btnMagnifyAdd = New System.Windows.Forms.Button()
        Me.txtMagnifyFontSize = New System.Windows.Forms.TextBox()
        Me.cbMagnifyFontType = New System.Windows.Forms.ComboBox()
        Me.cbMagnifyFontName = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tpStirixi = New System.Windows.Forms.TabPage()
        Me.lblStirixiSummary = New System.Windows.Forms.Label()
        Me.btnStirixiDelete = New System.Windows.Forms.Button()
        Me.btnAddStirixiSubject = New System.Windows.Forms.Button()
        Me.lvStirixi = New System.Windows.Forms.ListView()
        Me.Subject = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.periods = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.did_class = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.did_stirixi = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.txtStirixiPeriods = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cbStirixiSubject = New System.Windows.Forms.ComboBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtComments = New System.Windows.Forms.TextBox()
        Me.tcExtraSettings.SuspendLayout()
        Me.tpHome.SuspendLayout()
        Me.tpMagnify.SuspendLayout()
        Me.tpStirixi.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtAM
        '
        Me.txtAM.Location = New System.Drawing.Point(55, 39)
        Me.txtAM.Name = "txtAM"
        Me.txtAM.Size = New System.Drawing.Size(100, 26)
        Me.txtAM.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(37, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "ΑΜ:"
        '
        'lblLastName
        '
        Me.lblLastName.AutoSize = True
        Me.lblLastName.Location = New System.Drawing.Point(161, 42)
        Me.lblLastName.Name = "lblLastName"
        Me.lblLastName.Size = New System.Drawing.Size(90, 20)
        Me.lblLastName.TabIndex = 1
        Me.lblLastName.Text = "<Επώνυμο>"
        '
        'lblFirstName
        '
        Me.lblFirstName.AutoSize = True
        Me.lblFirstName.Location = New System.Drawing.Point(389, 42)
        Me.lblFirstName.Name = "lblFirstName"
        Me.lblFirstName.Size = New System.Drawing.Size(74, 20)
        Me.lblFirstName.TabIndex = 2
        Me.lblFirstName.Text = "<Όνομα>"
        '
        'lblClass
        '
        Me.lblClass.AutoSize = True
        Me.lblClass.Location = New System.Drawing.Point(597, 42)
        Me.lblClass.Name = "lblClass"
        Me.lblClass.Size = New System.Drawing.Size(72, 20)
        Me.lblClass.TabIndex = 3
        Me.lblClass.Text = "<Τμήμα>"
        '
        'lblOMPKat
        '
        Me.lblOMPKat.AutoSize = True
        Me.lblOMPKat.Location = New System.Drawing.Point(743, 42)
        Me.lblOMPKat.Name = "lblOMPKat"
        Me.lblOMPKat.Size = New System.Drawing.Size(156, 20)
        Me.lblOMPKat.TabIndex = 4
        Me.lblOMPKat.Text = "<ΟΜΠ/Κατέυθυνση>"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 112)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 20)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Φύλο:"
        '
        'lblID
        '
        Me.lblID.AutoSize = True
        Me.lblID.Location = New System.Drawing.Point(161, 112)
        Me.lblID.Name = "lblID"
        Me.lblID.Size = New System.Drawing.Size(94, 20)
        Me.lblID.TabIndex = 8
        Me.lblID.Text = "Ταυτότητα:"
        '
        'cbSex
        '
        Me.cbSex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSex.FormattingEnabled = True
        Me.cbSex.Items.AddRange(New Object() {"", "Α", "Κ"})
        Me.cbSex.Location = New System.Drawing.Point(71, 109)
        Me.cbSex.Name = "cbSex"
        Me.cbSex.Size = New System.Drawing.Size(68, 28)
        Me.cbSex.TabIndex = 5
        '
        'txtID
        '
        Me.txtID.Location = New System.Drawing.Point(261, 109)
        Me.txtID.Name = "txtID"
        Me.txtID.Size = New System.Drawing.Size(183, 26)
        Me.txtID.TabIndex = 6
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(466, 112)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(106, 20)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Αρ. Φακέλου:"
        '
        'txtFileID
        '
        Me.txtFileID.Location = New System.Drawing.Point(578, 109)
        Me.txtFileID.Name = "txtFileID"
        Me.txtFileID.Size = New System.Drawing.Size(183, 26)
        Me.txtFileID.TabIndex = 7
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 170)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(110, 20)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Πρόβλημα/τα:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 218)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(117, 20)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Διευκολύνσεις:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(12, 263)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(93, 20)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "Απαλλαγές:"
        '
        'txtDieykolynseis
        '
        Me.txtDieykolynseis.Location = New System.Drawing.Point(134, 215)
        Me.txtDieykolynseis.Name = "txtDieykolynseis"
        Me.txtDieykolynseis.ReadOnly = True
        Me.txtDieykolynseis.Size = New System.Drawing.Size(984, 26)
        Me.txtDieykolynseis.TabIndex = 11
        '
        'btnDiefkolinsisDrop
        '
        Me.btnDiefkolinsisDrop.Font = New System.Drawing.Font("Webdings", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnDiefkolinsisDrop.Location = New System.Drawing.Point(1082, 215)
        Me.btnDiefkolinsisDrop.Name = "btnDiefkolinsisDrop"
        Me.btnDiefkolinsisDrop.Size = New System.Drawing.Size(36, 26)
        Me.btnDiefkolinsisDrop.TabIndex = 12
        Me.btnDiefkolinsisDrop.Text = "6"
        Me.btnDiefkolinsisDrop.UseVisualStyleBackColor = True
        '
        'lvDiefkolynseis
        '
        Me.lvDiefkolynseis.CheckBoxes = True
        Me.lvDiefkolynseis.HideSelection = False
        Me.lvDiefkolynseis.Location = New System.Drawing.Point(134, 247)
        Me.lvDiefkolynseis.Name = "lvDiefkolynseis"
        Me.lvDiefkolynseis.Size = New System.Drawing.Size(984, 10)
        Me.lvDiefkolynseis.TabIndex = 13
        Me.lvDiefkolynseis.TabStop = False
        Me.lvDiefkolynseis.UseCompatibleStateImageBehavior = False
        Me.lvDiefkolynseis.View = System.Windows.Forms.View.Details
        Me.lvDiefkolynseis.Visible = False
        '
        'txtProblems
        '
        Me.txtProblems.Location = New System.Drawing.Point(134, 167)
        Me.txtProblems.Name = "txtProblems"
        Me.txtProblems.ReadOnly = True
        Me.txtProblems.Size = New System.Drawing.Size(984, 26)
        Me.txtProblems.TabIndex = 8
        '
        'btnProblemsDrop
        '
        Me.btnProblemsDrop.Font = New System.Drawing.Font("Webdings", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnProblemsDrop.Location = New System.Drawing.Point(1082, 167)
        Me.btnProblemsDrop.Name = "btnProblemsDrop"
        Me.btnProblemsDrop.Size = New System.Drawing.Size(36, 26)
        Me.btnProblemsDrop.TabIndex = 9
        Me.btnProblemsDrop.Text = "6"
        Me.btnProblemsDrop.UseVisualStyleBackColor = True
        '
        'lvProblems
        '
        Me.lvProblems.CheckBoxes = True
        Me.lvProblems.HideSelection = False
        Me.lvProblems.Location = New System.Drawing.Point(134, 199)
        Me.lvProblems.Name = "lvProblems"
        Me.lvProblems.Size = New System.Drawing.Size(984, 10)
        Me.lvProblems.TabIndex = 10
        Me.lvProblems.TabStop = False
        Me.lvProblems.UseCompatibleStateImageBehavior = False
        Me.lvProblems.View = System.Windows.Forms.View.Details
        Me.lvProblems.Visible = False
        '
        'txtApallages
        '
        Me.txtApallages.Location = New System.Drawing.Point(134, 263)
        Me.txtApallages.Name = "txtApallages"
        Me.txtApallages.ReadOnly = True
        Me.txtApallages.Size = New System.Drawing.Size(984, 26)
        Me.txtApallages.TabIndex = 14
        '
        'btnApallagesDrop
        '
        Me.btnApallagesDrop.Font = New System.Drawing.Font("Webdings", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnApallagesDrop.Location = New System.Drawing.Point(1082, 263)
        Me.btnApallagesDrop.Name = "btnApallagesDrop"
        Me.btnApallagesDrop.Size = New System.Drawing.Size(36, 26)
        Me.btnApallagesDrop.TabIndex = 15
        Me.btnApallagesDrop.Text = "6"
        Me.btnApallagesDrop.UseVisualStyleBackColor = True
        '
        'lvApallages
        '
        Me.lvApallages.CheckBoxes = True
        Me.lvApallages.HideSelection = False
        Me.lvApallages.Location = New System.Drawing.Point(134, 295)
        Me.lvApallages.Name = "lvApallages"
        Me.lvApallages.Size = New System.Drawing.Size(984, 10)
        Me.lvApallages.TabIndex = 16
        Me.lvApallages.TabStop = False
        Me.lvApallages.UseCompatibleStateImageBehavior = False
        Me.lvApallages.View = System.Windows.Forms.View.Details
        Me.lvApallages.Visible = False
        '
        'lvCategory
        '
        Me.lvCategory.CheckBoxes = True
        Me.lvCategory.HideSelection = False
        Me.lvCategory.Location = New System.Drawing.Point(134, 343)
        Me.lvCategory.Name = "lvCategory"
        Me.lvCategory.Size = New System.Drawing.Size(984, 10)
        Me.lvCategory.TabIndex = 20
        Me.lvCategory.TabStop = False
        Me.lvCategory.UseCompatibleStateImageBehavior = False
        Me.lvCategory.View = System.Windows.Forms.View.Details
        Me.lvCategory.Visible = False
        '
        'btnCategoryDrop
        '
        Me.btnCategoryDrop.Font = New System.Drawing.Font("Webdings", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnCategoryDrop.Location = New System.Drawing.Point(1082, 311)
        Me.btnCategoryDrop.Name = "btnCategoryDrop"
        Me.btnCategoryDrop.Size = New System.Drawing.Size(36, 26)
        Me.btnCategoryDrop.TabIndex = 19
        Me.btnCategoryDrop.Text = "6"
        Me.btnCategoryDrop.UseVisualStyleBackColor = True
        '
        'txtCategory
        '
        Me.txtCategory.Location = New System.Drawing.Point(134, 311)
        Me.txtCategory.Name = "txtCategory"
        Me.txtCategory.ReadOnly = True
        Me.txtCategory.Size = New System.Drawing.Size(984, 26)
        Me.txtCategory.TabIndex = 18
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 311)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 20)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "Κατηγορία:"
        '
        'tcExtraSettings
        '
        Me.tcExtraSettings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tcExtraSettings.Controls.Add(Me.tpHome)
        Me.tcExtraSettings.Controls.Add(Me.tpMagnify)
        Me.tcExtraSettings.Controls.Add(Me.tpStirixi)
        Me.tcExtraSettings.Location = New System.Drawing.Point(12, 432)
        Me.tcExtraSettings.Name = "tcExtraSettings"
        Me.tcExtraSettings.SelectedIndex = 0
        Me.tcExtraSettings.Size = New System.Drawing.Size(1106, 222)
        Me.tcExtraSettings.TabIndex = 21
        Me.tcExtraSettings.Visible = False
        '
        'tpHome
        '
        Me.tpHome.Controls.Add(Me.cbHomeHomeTeacher)
        Me.tpHome.Controls.Add(Me.Label14)
        Me.tpHome.Controls.Add(Me.btnAddEditHomeTeachers)
        Me.tpHome.Controls.Add(Me.lblHomeSummary)
        Me.tpHome.Controls.Add(Me.btnHomeDelete)
        Me.tpHome.Controls.Add(Me.btnAddHomeSubject)
        Me.tpHome.Controls.Add(Me.lvHome)
        Me.tpHome.Controls.Add(Me.txtHomePeriods)
        Me.tpHome.Controls.Add(Me.Label12)
        Me.tpHome.Controls.Add(Me.Label13)
        Me.tpHome.Controls.Add(Me.cbHomeSubject)
        Me.tpHome.Location = New System.Drawing.Point(4, 29)
        Me.tpHome.Name = "tpHome"
        Me.tpHome.Padding = New System.Windows.Forms.Padding(3)
        Me.tpHome.Size = New System.Drawing.Size(1098, 189)
        Me.tpHome.TabIndex = 1
        Me.tpHome.Text = "Κατ' Οίκον"
        Me.tpHome.UseVisualStyleBackColor = True
        '
        'cbHomeHomeTeacher
        '
        Me.cbHomeHomeTeacher.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbHomeHomeTeacher.FormattingEnabled = True
        Me.cbHomeHomeTeacher.Location = New System.Drawing.Point(731, 10)
        Me.cbHomeHomeTeacher.Name = "cbHomeHomeTeacher"
        Me.cbHomeHomeTeacher.Size = New System.Drawing.Size(264, 28)
        Me.cbHomeHomeTeacher.TabIndex = 19
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(558, 13)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(167, 20)
        Me.Label14.TabIndex = 18
        Me.Label14.Text = "Καθηγητής κατ' οίκον:"
        '
        'btnAddEditHomeTeachers
        '
        Me.btnAddEditHomeTeachers.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddEditHomeTeachers.Location = New System.Drawing.Point(18, 147)
        Me.btnAddEditHomeTeachers.Name = "btnAddEditHomeTeachers"
        Me.btnAddEditHomeTeachers.Size = New System.Drawing.Size(278, 26)
        Me.btnAddEditHomeTeachers.TabIndex = 17
        Me.btnAddEditHomeTeachers.Text = "Προσθήκη Καθηγητών Κατ' Οίκον"
        Me.btnAddEditHomeTeachers.UseVisualStyleBackColor = True
        '
        'lblHomeSummary
        '
        Me.lblHomeSummary.AutoSize = True
        Me.lblHomeSummary.Location = New System.Drawing.Point(1092, 10)
        Me.lblHomeSummary.Name = "lblHomeSummary"
        Me.lblHomeSummary.Size = New System.Drawing.Size(0, 20)
        Me.lblHomeSummary.TabIndex = 16
        '
        'btnHomeDelete
        '
        Me.btnHomeDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnHomeDelete.Enabled = False
        Me.btnHomeDelete.Location = New System.Drawing.Point(994, 147)
        Me.btnHomeDelete.Name = "btnHomeDelete"
        Me.btnHomeDelete.Size = New System.Drawing.Size(98, 26)
        Me.btnHomeDelete.TabIndex = 15
        Me.btnHomeDelete.Text = "Διαγραφή"
        Me.btnHomeDelete.UseVisualStyleBackColor = True
        '
        'btnAddHomeSubject
        '
        Me.btnAddHomeSubject.Location = New System.Drawing.Point(1001, 10)
        Me.btnAddHomeSubject.Name = "btnAddHomeSubject"
        Me.btnAddHomeSubject.Size = New System.Drawing.Size(91, 28)
        Me.btnAddHomeSubject.TabIndex = 14
        Me.btnAddHomeSubject.Text = "Προσθήκη"
        Me.btnAddHomeSubject.UseVisualStyleBackColor = True
        '
        'lvHome
        '
        Me.lvHome.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvHome.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5})
        Me.lvHome.HideSelection = False
        Me.lvHome.Location = New System.Drawing.Point(18, 44)
        Me.lvHome.Name = "lvHome"
        Me.lvHome.Size = New System.Drawing.Size(1074, 97)
        Me.lvHome.TabIndex = 13
        Me.lvHome.UseCompatibleStateImageBehavior = False
        Me.lvHome.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Μάθημα"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Αρ. Περιόδων"
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Διδάσκων Τάξης"
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Διδάσκων Οικία"
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "HomeTeacherID"
        '
        'txtHomePeriods
        '
        Me.txtHomePeriods.Location = New System.Drawing.Point(424, 10)
        Me.txtHomePeriods.Name = "txtHomePeriods"
        Me.txtHomePeriods.Size = New System.Drawing.Size(100, 26)
        Me.txtHomePeriods.TabIndex = 12
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(310, 13)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(108, 20)
        Me.Label12.TabIndex = 11
        Me.Label12.Text = "Αρ. Περιόδων:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(3, 13)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(71, 20)
        Me.Label13.TabIndex = 10
        Me.Label13.Text = "Μάθημα:"
        '
        'cbHomeSubject
        '
        Me.cbHomeSubject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbHomeSubject.FormattingEnabled = True
        Me.cbHomeSubject.Location = New System.Drawing.Point(80, 10)
        Me.cbHomeSubject.Name = "cbHomeSubject"
        Me.cbHomeSubject.Size = New System.Drawing.Size(211, 28)
        Me.cbHomeSubject.TabIndex = 9
        '
        'tpMagnify
        '
        Me.tpMagnify.Controls.Add(Me.lblMagnifySummary)
        Me.tpMagnify.Controls.Add(Me.btnMagnifyAdd)
        Me.tpMagnify.Controls.Add(Me.txtMagnifyFontSize)
        Me.tpMagnify.Controls.Add(Me.cbMagnifyFontType)
        Me.tpMagnify.Controls.Add(Me.cbMagnifyFontName)
        Me.tpMagnify.Controls.Add(Me.Label3)
        Me.tpMagnify.Location = New System.Drawing.Point(4, 29)
        Me.tpMagnify.Name = "tpMagnify"
        Me.tpMagnify.Padding = New System.Windows.Forms.Padding(3)
        Me.tpMagnify.Size = New System.Drawing.Size(1098, 189)
        Me.tpMagnify.TabIndex = 0
        Me.tpMagnify.Text = "Μεγένθυνση"
        Me.tpMagnify.UseVisualStyleBackColor = True
        '
        'lblMagnifySummary
        '
        Me.lblMagnifySummary.AutoSize = True
        Me.lblMagnifySummary.Location = New System.Drawing.Point(133, 46)
        Me.lblMagnifySummary.Name = "lblMagnifySummary"
        Me.lblMagnifySummary.Size = New System.Drawing.Size(0, 20)
        Me.lblMagnifySummary.TabIndex = 6
        '
        'btnMagnifyAdd
        '
        Me.btnMagnifyAdd.Enabled = False
        Me.btnMagnifyAdd.Location = New System.Drawing.Point(621, 7)
        Me.btnMagnifyAdd.Name = "btnMagnifyAdd"
        Me.btnMagnifyAdd.Size = New System.Drawing.Size(98, 28)
        Me.btnMagnifyAdd.TabIndex = 5
        Me.btnMagnifyAdd.Text = "Προσθήκη"
        Me.btnMagnifyAdd.UseVisualStyleBackColor = True
        '
        'txtMagnifyFontSize
        '
        Me.txtMagnifyFontSize.Location = New System.Drawing.Point(514, 9)
        Me.txtMagnifyFontSize.Name = "txtMagnifyFontSize"
        Me.txtMagnifyFontSize.Size = New System.Drawing.Size(100, 26)
        Me.txtMagnifyFontSize.TabIndex = 3
        '
        'cbMagnifyFontType
        '
        Me.cbMagnifyFontType.FormattingEnabled = True
        Me.cbMagnifyFontType.Items.AddRange(New Object() {"Regular", "Bold"})
        Me.cbMagnifyFontType.Location = New System.Drawing.Point(350, 7)
        Me.cbMagnifyFontType.Name = "cbMagnifyFontType"
        Me.cbMagnifyFontType.Size = New System.Drawing.Size(158, 28)
        Me.cbMagnifyFontType.TabIndex = 2
        '
        'cbMagnifyFontName
        '
        Me.cbMagnifyFontName.FormattingEnabled = True
        Me.cbMagnifyFontName.Items.AddRange(New Object() {"", "Arial"})
        Me.cbMagnifyFontName.Location = New System.Drawing.Point(137, 6)
        Me.cbMagnifyFontName.Name = "cbMagnifyFontName"
        Me.cbMagnifyFontName.Size = New System.Drawing.Size(206, 28)
        Me.cbMagnifyFontName.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(125, 20)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Γραμματοσειρά:"
        '
        'tpStirixi
        '
        Me.tpStirixi.Controls.Add(Me.lblStirixiSummary)
        Me.tpStirixi.Controls.Add(Me.btnStirixiDelete)
        Me.tpStirixi.Controls.Add(Me.btnAddStirixiSubject)
        Me.tpStirixi.Controls.Add(Me.lvStirixi)
        Me.tpStirixi.Controls.Add(Me.txtStirixiPeriods)
        Me.tpStirixi.Controls.Add(Me.Label10)
        Me.tpStirixi.Controls.Add(Me.Label4)
        Me.tpStirixi.Controls.Add(Me.cbStirixiSubject)
        Me.tpStirixi.Location = New System.Drawing.Point(4, 29)
        Me.tpStirixi.Name = "tpStirixi"
        Me.tpStirixi.Size = New System.Drawing.Size(1098, 189)
        Me.tpStirixi.TabIndex = 2
        Me.tpStirixi.Text = "Στήριξη"
        Me.tpStirixi.UseVisualStyleBackColor = True
        '
        'lblStirixiSummary
        '
        Me.lblStirixiSummary.AutoSize = True
        Me.lblStirixiSummary.Location = New System.Drawing.Point(647, 13)
        Me.lblStirixiSummary.Name = "lblStirixiSummary"
        Me.lblStirixiSummary.Size = New System.Drawing.Size(0, 20)
        Me.lblStirixiSummary.TabIndex = 8
        '
        'btnStirixiDelete
        '
        Me.btnStirixiDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnStirixiDelete.Enabled = False
        Me.btnStirixiDelete.Location = New System.Drawing.Point(989, 147)
        Me.btnStirixiDelete.Name = "btnStirixiDelete"
        Me.btnStirixiDelete.Size = New System.Drawing.Size(98, 26)
        Me.btnStirixiDelete.TabIndex = 6
        Me.btnStirixiDelete.Text = "Διαγραφή"
        Me.btnStirixiDelete.UseVisualStyleBackColor = True
        '
        'btnAddStirixiSubject
        '
        Me.btnAddStirixiSubject.Location = New System.Drawing.Point(550, 10)
        Me.btnAddStirixiSubject.Name = "btnAddStirixiSubject"
        Me.btnAddStirixiSubject.Size = New System.Drawing.Size(91, 26)
        Me.btnAddStirixiSubject.TabIndex = 5
        Me.btnAddStirixiSubject.Text = "Προσθήκη"
        Me.btnAddStirixiSubject.UseVisualStyleBackColor = True
        '
        'lvStirixi
        '
        Me.lvStirixi.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvStirixi.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Subject, Me.periods, Me.did_class, Me.did_stirixi})
        Me.lvStirixi.HideSelection = False
        Me.lvStirixi.Location = New System.Drawing.Point(18, 44)
        Me.lvStirixi.Name = "lvStirixi"
        Me.lvStirixi.Size = New System.Drawing.Size(1069, 97)
        Me.lvStirixi.TabIndex = 4
        Me.lvStirixi.UseCompatibleStateImageBehavior = False
        Me.lvStirixi.View = System.Windows.Forms.View.Details
        '
        'Subject
        '
        Me.Subject.Text = "Μάθημα"
        '
        'periods
        '
        Me.periods.Text = "Αρ. Περιόδων"
        '
        'did_class
        '
        Me.did_class.Text = "Διδάσκων Τάξης"
        '
        'did_stirixi
        '
        Me.did_stirixi.Text = "Διδάσκων Στήριξης"
        '
        'txtStirixiPeriods
        '
        Me.txtStirixiPeriods.Location = New System.Drawing.Point(424, 10)
        Me.txtStirixiPeriods.Name = "txtStirixiPeriods"
        Me.txtStirixiPeriods.Size = New System.Drawing.Size(100, 26)
        Me.txtStirixiPeriods.TabIndex = 3
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(310, 13)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(108, 20)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "Αρ. Περιόδων:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 13)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(71, 20)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Μάθημα:"
        '
        'cbStirixiSubject
        '
        Me.cbStirixiSubject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbStirixiSubject.FormattingEnabled = True
        Me.cbStirixiSubject.Location = New System.Drawing.Point(80, 10)
        Me.cbStirixiSubject.Name = "cbStirixiSubject"
        Me.cbStirixiSubject.Size = New System.Drawing.Size(211, 28)
        Me.cbStirixiSubject.TabIndex = 0
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(992, 656)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(122, 27)
        Me.btnSave.TabIndex = 22
        Me.btnSave.Text = "Αποθήκευση"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Enabled = False
        Me.btnDelete.Location = New System.Drawing.Point(12, 656)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(110, 27)
        Me.btnDelete.TabIndex = 23
        Me.btnDelete.Text = "Διαγραφή"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(16, 371)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(62, 20)
        Me.Label11.TabIndex = 24
        Me.Label11.Text = "Σχόλια:"
        '
        'txtComments
        '
        Me.txtComments.Location = New System.Drawing.Point(134, 368)
        Me.txtComments.Multiline = True
        Me.txtComments.Name = "txtComments"
        Me.txtComments.Size = New System.Drawing.Size(984, 58)
        Me.txtComments.TabIndex = 25
        '
        'frmStudentSpecialNeedsAddEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1130, 695)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.lvCategory)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lvProblems)
        Me.Controls.Add(Me.lvApallages)
        Me.Controls.Add(Me.lvDiefkolynseis)
        Me.Controls.Add(Me.btnProblemsDrop)
        Me.Controls.Add(Me.btnApallagesDrop)
        Me.Controls.Add(Me.btnDiefkolinsisDrop)
        Me.Controls.Add(Me.txtProblems)
        Me.Controls.Add(Me.txtApallages)
        Me.Controls.Add(Me.txtDieykolynseis)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtFileID)
        Me.Controls.Add(Me.txtID)
        Me.Controls.Add(Me.cbSex)
        Me.Controls.Add(Me.lblID)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblOMPKat)
        Me.Controls.Add(Me.lblClass)
        Me.Controls.Add(Me.lblFirstName)
        Me.Controls.Add(Me.lblLastName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtAM)
        Me.Controls.Add(Me.btnCategoryDrop)
        Me.Controls.Add(Me.txtCategory)
        Me.Controls.Add(Me.tcExtraSettings)
        Me.Controls.Add(Me.txtComments)
        Me.Controls.Add(Me.Label11)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmStudentSpecialNeedsAddEdit"
        Me.Text = "Προσθήκη / Επεξεργασία Μαθητή"
        Me.tcExtraSettings.ResumeLayout(False)
        Me.tpHome.ResumeLayout(False)
        Me.tpHome.PerformLayout()
        Me.tpMagnify.ResumeLayout(False)
        Me.tpMagnify.PerformLayout()
        Me.tpStirixi.ResumeLayout(False)
        Me.tpStirixi.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtAM As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblLastName As System.Windows.Forms.Label
    Friend WithEvents lblFirstName As System.Windows.Forms.Label
    Friend WithEvents lblClass As System.Windows.Forms.Label
    Friend WithEvents lblOMPKat As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblID As System.Windows.Forms.Label
    Friend WithEvents cbSex As System.Windows.Forms.ComboBox
    Friend WithEvents txtID As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtFileID As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtDieykolynseis As System.Windows.Forms.TextBox
    Friend WithEvents btnDiefkolinsisDrop As System.Windows.Forms.Button
    Friend WithEvents lvDiefkolynseis As System.Windows.Forms.ListView
    Friend WithEvents txtProblems As System.Windows.Forms.TextBox
    Friend WithEvents btnProblemsDrop As System.Windows.Forms.Button
    Friend WithEvents lvProblems As System.Windows.Forms.ListView
    Friend WithEvents txtApallages As System.Windows.Forms.TextBox
    Friend WithEvents btnApallagesDrop As System.Windows.Forms.Button
    Friend WithEvents lvApallages As System.Windows.Forms.ListView
    Friend WithEvents lvCategory As System.Windows.Forms.ListView
    Friend WithEvents btnCategoryDrop As System.Windows.Forms.Button
    Friend WithEvents txtCategory As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tcExtraSettings As System.Windows.Forms.TabControl
    Friend WithEvents tpMagnify As System.Windows.Forms.TabPage
    Friend WithEvents txtMagnifyFontSize As System.Windows.Forms.TextBox
    Friend WithEvents cbMagnifyFontType As System.Windows.Forms.ComboBox
    Friend WithEvents cbMagnifyFontName As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tpHome As System.Windows.Forms.TabPage
    Friend WithEvents tpStirixi As System.Windows.Forms.TabPage
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbStirixiSubject As System.Windows.Forms.ComboBox
    Friend WithEvents btnStirixiDelete As System.Windows.Forms.Button
    Friend WithEvents btnAddStirixiSubject As System.Windows.Forms.Button
    Friend WithEvents lvStirixi As System.Windows.Forms.ListView
    Friend WithEvents Subject As System.Windows.Forms.ColumnHeader
    Friend WithEvents periods As System.Windows.Forms.ColumnHeader
    Friend WithEvents txtStirixiPeriods As System.Windows.Forms.TextBox
    Friend WithEvents btnMagnifyAdd As System.Windows.Forms.Button
    Friend WithEvents lblMagnifySummary As System.Windows.Forms.Label
    Friend WithEvents lblStirixiSummary As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents lblHomeSummary As System.Windows.Forms.Label
    Friend WithEvents btnHomeDelete As System.Windows.Forms.Button
    Friend WithEvents btnAddHomeSubject As System.Windows.Forms.Button
    Friend WithEvents lvHome As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents txtHomePeriods As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cbHomeSubject As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtComments As System.Windows.Forms.TextBox
    Friend WithEvents did_class As System.Windows.Forms.ColumnHeader
    Friend WithEvents did_stirixi As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnAddEditHomeTeachers As System.Windows.Forms.Button
    Friend WithEvents cbHomeHomeTeacher As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
End Class
