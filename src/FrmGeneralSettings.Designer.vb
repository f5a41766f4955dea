<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmGeneralSettings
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.lblTimeOut = New System.Windows.Forms.Label()
        Me.nudTimeOut = New System.Windows.Forms.NumericUpDown()
        Me.lblAM_Length = New System.Windows.Forms.Label()
        Me.nudAM_Length = New System.Windows.Forms.NumericUpDown()
        Me.chkSEW = New System.Windows.Forms.CheckBox()
        Me.chkEnableFaultReport = New System.Windows.Forms.CheckBox()
        Me.chkEnableStudentShortLeave = New System.Windows.Forms.CheckBox()
        Me.chkShowMessageForNoAbsence = New System.Windows.Forms.CheckBox()
        Me.chkShowMessageForNoTaughtMaterial = New System.Windows.Forms.CheckBox()
        Me.chkAllowSeaToViewAllClasses = New System.Windows.Forms.CheckBox()
        Me.chkAllowMoreThanOneClassPerYT = New System.Windows.Forms.CheckBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.lblDays2Lock = New System.Windows.Forms.Label()
        Me.nudDays2Lock = New System.Windows.Forms.NumericUpDown()
        Me.chkExcusePermit = New System.Windows.Forms.CheckBox()
        Me.chkUniform = New System.Windows.Forms.CheckBox()
        Me.chkDisturb = New System.Windows.Forms.CheckBox()
        Me.chkGoneToActivity = New System.Windows.Forms.CheckBox()
        Me.chkdisableautoabsence = New System.Windows.Forms.CheckBox()
        Me.lblTmhmaIncrease = New System.Windows.Forms.Label()
        Me.nudTmhmaIncrease = New System.Windows.Forms.NumericUpDown()
        Me.chkYTSendSMS = New System.Windows.Forms.CheckBox()
        Me.chkPrintDailyAbsence_DoNotDisplayKanenas_Default = New System.Windows.Forms.CheckBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.lblDelayType = New System.Windows.Forms.Label()
        Me.cbDelayType = New System.Windows.Forms.ComboBox()
        Me.lblDelayCount = New System.Windows.Forms.Label()
        Me.nudDelayCount = New System.Windows.Forms.NumericUpDown()
        Me.chkDelayManagement = New System.Windows.Forms.CheckBox()
        Me.chkAbsence_DelayDoNotWarnAtLoad = New System.Windows.Forms.CheckBox()
        Me.lblDelayMinutes = New System.Windows.Forms.Label()
        Me.nudDelayMinutes = New System.Windows.Forms.NumericUpDown()
        Me.lblDelayTotal = New System.Windows.Forms.Label()
        Me.nudDelayTotal = New System.Windows.Forms.NumericUpDown()
        Me.lblDelay2Count = New System.Windows.Forms.Label()
        Me.nudDelay2Count = New System.Windows.Forms.NumericUpDown()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.chkExcusePermit_ShowTeacherSign = New System.Windows.Forms.CheckBox()
        Me.chkExcusePermit_ShowTeacherAbMess = New System.Windows.Forms.CheckBox()
        Me.chkShowBDNameInExcusePermitOut = New System.Windows.Forms.CheckBox()
        Me.chkExcusePermitOutonly1Copy = New System.Windows.Forms.CheckBox()
        Me.chkExcusePermitINonly1Copy = New System.Windows.Forms.CheckBox()
        Me.lblExcusePermit_In_Note = New System.Windows.Forms.Label()
        Me.txtExcusePermit_In_Note = New System.Windows.Forms.TextBox()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.lblSub_ExoBD = New System.Windows.Forms.Label()
        Me.txtSub_ExoBD = New System.Windows.Forms.TextBox()
        Me.chkAutoFirstLast = New System.Windows.Forms.CheckBox()
        Me.chkTransferSubs = New System.Windows.Forms.CheckBox()
        Me.chkCoChangesAllowed = New System.Windows.Forms.CheckBox()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.lblPeopleAllowdToEnterActivities = New System.Windows.Forms.Label()
        Me.cbPeopleAllowdToEnterActivities = New System.Windows.Forms.ComboBox()
        Me.chkForbitAddActivity = New System.Windows.Forms.CheckBox()
        Me.chkDDKPrintDescription = New System.Windows.Forms.CheckBox()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.chkMulTests = New System.Windows.Forms.CheckBox()
        Me.chkNoContiniousTests = New System.Windows.Forms.CheckBox()
        Me.lblNoOfContiniousTestsDays = New System.Windows.Forms.Label()
        Me.nudNoOfContiniousTestsDays = New System.Windows.Forms.NumericUpDown()
        Me.lblNoOfContiniousTestsDiora = New System.Windows.Forms.Label()
        Me.nudNoOfContiniousTestsDiora = New System.Windows.Forms.NumericUpDown()
        Me.lblNoOfTestsPerWeek = New System.Windows.Forms.Label()
        Me.nudNoOfTestsPerWeek = New System.Windows.Forms.NumericUpDown()
        Me.lbltstRetDateChangeAllow = New System.Windows.Forms.Label()
        Me.nudtstRetDateChangeAllow = New System.Windows.Forms.NumericUpDown()
        Me.chktstViewAllNotReturned = New System.Windows.Forms.CheckBox()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.lblCardToPrint = New System.Windows.Forms.Label()
        Me.cbCardToPrint = New System.Windows.Forms.ComboBox()
        Me.chkPrintNewCard = New System.Windows.Forms.CheckBox()
        Me.chkPrintCustomFieldsWithOldCard = New System.Windows.Forms.CheckBox()
        Me.chkPrintRegSep = New System.Windows.Forms.CheckBox()
        Me.chkPrintAM = New System.Windows.Forms.CheckBox()
        Me.chkShowAMOnTitle = New System.Windows.Forms.CheckBox()
        Me.chkOMP = New System.Windows.Forms.CheckBox()
        Me.chkPrintOMPWithClass = New System.Windows.Forms.CheckBox()
        Me.chkParentReceipt = New System.Windows.Forms.CheckBox()
        Me.TabPage9 = New System.Windows.Forms.TabPage()
        Me.chkOff_KA_NN = New System.Windows.Forms.CheckBox()
        Me.chkOff_YT_NN = New System.Windows.Forms.CheckBox()
        Me.chkOff_YSEA_NN = New System.Windows.Forms.CheckBox()
        Me.chkOff_YBD_NN = New System.Windows.Forms.CheckBox()
        Me.chkOffenceDisablePMByKataggellonBD = New System.Windows.Forms.CheckBox()
        Me.chkPrintOffenceFullDay = New System.Windows.Forms.CheckBox()
        Me.chkPrintDirectorSign = New System.Windows.Forms.CheckBox()
        Me.TabPage10 = New System.Windows.Forms.TabPage()
        Me.lblPO_GradeChoices_Key = New System.Windows.Forms.Label()
        Me.cbPO_GradeChoices_Key = New System.Windows.Forms.ComboBox()
        Me.chkDoNotPrintLegend = New System.Windows.Forms.CheckBox()
        Me.chkDoNotShowPrintButtonForPO = New System.Windows.Forms.CheckBox()
        Me.TabPage11 = New System.Windows.Forms.TabPage()
        Me.chkAutoSMS_Absence1 = New System.Windows.Forms.CheckBox()
        Me.lblAutoSMS_Absence1_time = New System.Windows.Forms.Label()
        Me.dtpAutoSMS_Absence1_time = New System.Windows.Forms.DateTimePicker()
        Me.chkAutoSMS_Delay1 = New System.Windows.Forms.CheckBox()
        Me.lblAutoSMS_Delay1_time = New System.Windows.Forms.Label()
        Me.dtpAutoSMS_Delay1_time = New System.Windows.Forms.DateTimePicker()
        Me.chkAutoSMS_AbsenceDay = New System.Windows.Forms.CheckBox()
        Me.lblAutoSMS_AbsenceDay_time = New System.Windows.Forms.Label()
        Me.dtpAutoSMS_AbsenceDay_time = New System.Windows.Forms.DateTimePicker()
        Me.TabPage12 = New System.Windows.Forms.TabPage()
        Me.chkEnableAutoBackUp = New System.Windows.Forms.CheckBox()
        Me.lblAutoBackUpFolder = New System.Windows.Forms.Label()
        Me.txtAutoBackUpFolder = New System.Windows.Forms.TextBox()
        Me.lblAutoBackUpUserName = New System.Windows.Forms.Label()
        Me.txtAutoBackUpUserName = New System.Windows.Forms.TextBox()
        Me.lblAutoBackUpPassword = New System.Windows.Forms.Label()
        Me.txtAutoBackUpPassword = New System.Windows.Forms.TextBox()
        Me.TabPage14 = New System.Windows.Forms.TabPage()
        Me.lblMaxStPerRoom_Exams = New System.Windows.Forms.Label()
        Me.nudMaxStPerRoom_Exams = New System.Windows.Forms.NumericUpDown()
        Me.lblExamsStudentSortMode = New System.Windows.Forms.Label()
        Me.cbExamsStudentSortMode = New System.Windows.Forms.ComboBox()
        Me.lblNoOfPapersForSup = New System.Windows.Forms.Label()
        Me.nudNoOfPapersForSup = New System.Windows.Forms.NumericUpDown()
        Me.TabPage19 = New System.Windows.Forms.TabPage()
        Me.chkclubs_doNOTprintAM = New System.Windows.Forms.CheckBox()
        Me.TabPage21 = New System.Windows.Forms.TabPage()
        Me.chkAllowManageOfCovidTests = New System.Windows.Forms.CheckBox()
        Me.lblDateRangeForCovidTest = New System.Windows.Forms.Label()
        Me.nudDateRangeForCovidTest = New System.Windows.Forms.NumericUpDown()
        Me.lblDurationOfRapidTest = New System.Windows.Forms.Label()
        Me.nudDurationOfRapidTest = New System.Windows.Forms.NumericUpDown()
        Me.lblDurationOfVaccination = New System.Windows.Forms.Label()
        Me.nudDurationOfVaccination = New System.Windows.Forms.NumericUpDown()
        Me.lblDurationOfIllness = New System.Windows.Forms.Label()
        Me.nudDurationOfIllness = New System.Windows.Forms.NumericUpDown()
        Me.cmdUpdateCovidDates = New System.Windows.Forms.Button()
        Me.TabPage23 = New System.Windows.Forms.TabPage()
        Me.lblSyndetiki = New System.Windows.Forms.Label()
        Me.txtSyndetiki = New System.Windows.Forms.TextBox()
        Me.chkAllowUsersToViewSpecialNeeds = New System.Windows.Forms.CheckBox()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        Me.TabPage9.SuspendLayout()
        Me.TabPage10.SuspendLayout()
        Me.TabPage11.SuspendLayout()
        Me.TabPage12.SuspendLayout()
        Me.TabPage14.SuspendLayout()
        Me.TabPage19.SuspendLayout()
        Me.TabPage21.SuspendLayout()
        Me.TabPage23.SuspendLayout()
        CType(Me.nudTimeOut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudAM_Length, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDays2Lock, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTmhmaIncrease, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDelayCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDelayMinutes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDelayTotal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDelay2Count, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudNoOfContiniousTestsDays, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudNoOfContiniousTestsDiora, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudNoOfTestsPerWeek, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudtstRetDateChangeAllow, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMaxStPerRoom_Exams, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudNoOfPapersForSup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDateRangeForCovidTest, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDurationOfRapidTest, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDurationOfVaccination, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDurationOfIllness, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Controls.Add(Me.TabPage7)
        Me.TabControl1.Controls.Add(Me.TabPage8)
        Me.TabControl1.Controls.Add(Me.TabPage9)
        Me.TabControl1.Controls.Add(Me.TabPage10)
        Me.TabControl1.Controls.Add(Me.TabPage11)
        Me.TabControl1.Controls.Add(Me.TabPage12)
        Me.TabControl1.Controls.Add(Me.TabPage14)
        Me.TabControl1.Controls.Add(Me.TabPage19)
        Me.TabControl1.Controls.Add(Me.TabPage21)
        Me.TabControl1.Controls.Add(Me.TabPage23)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(920, 480)
        Me.TabControl1.TabIndex = 0
        '
        'lblTimeOut
        '
        Me.lblTimeOut.AutoSize = True
        Me.lblTimeOut.Location = New System.Drawing.Point(15, 18)
        Me.lblTimeOut.Name = "lblTimeOut"
        Me.lblTimeOut.TabIndex = 0
        Me.lblTimeOut.Text = "Αυτόματο κλείσιμο του προγράμματος μετά από αδράνεια (λεπτά):"
        '
        'nudTimeOut
        '
        Me.nudTimeOut.Location = New System.Drawing.Point(580, 15)
        Me.nudTimeOut.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.nudTimeOut.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudTimeOut.Name = "nudTimeOut"
        Me.nudTimeOut.Size = New System.Drawing.Size(90, 23)
        Me.nudTimeOut.TabIndex = 1
        Me.nudTimeOut.Tag = "TimeOut"
        '
        'lblAM_Length
        '
        Me.lblAM_Length.AutoSize = True
        Me.lblAM_Length.Location = New System.Drawing.Point(15, 48)
        Me.lblAM_Length.Name = "lblAM_Length"
        Me.lblAM_Length.TabIndex = 2
        Me.lblAM_Length.Text = "Μέγιστο πλήθος ψηφίων του Αριθμού Μητρώου (ΑΜ) μαθητή:"
        '
        'nudAM_Length
        '
        Me.nudAM_Length.Location = New System.Drawing.Point(580, 45)
        Me.nudAM_Length.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudAM_Length.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudAM_Length.Name = "nudAM_Length"
        Me.nudAM_Length.Size = New System.Drawing.Size(90, 23)
        Me.nudAM_Length.TabIndex = 3
        Me.nudAM_Length.Tag = "AM_Length"
        '
        'chkSEW
        '
        Me.chkSEW.AutoSize = True
        Me.chkSEW.Location = New System.Drawing.Point(15, 75)
        Me.chkSEW.Name = "chkSEW"
        Me.chkSEW.TabIndex = 4
        Me.chkSEW.Tag = "SEW"
        Me.chkSEW.Text = "Εμφάνιση των επιτηρήσεων διαγωνισμάτων στην αρχική οθόνη"
        Me.chkSEW.UseVisualStyleBackColor = True
        '
        'chkEnableFaultReport
        '
        Me.chkEnableFaultReport.AutoSize = True
        Me.chkEnableFaultReport.Location = New System.Drawing.Point(15, 105)
        Me.chkEnableFaultReport.Name = "chkEnableFaultReport"
        Me.chkEnableFaultReport.TabIndex = 5
        Me.chkEnableFaultReport.Tag = "EnableFaultReport"
        Me.chkEnableFaultReport.Text = "Ενεργοποίηση του κουμπιού «Αναφορά Βλάβης» στην αρχική οθόνη"
        Me.chkEnableFaultReport.UseVisualStyleBackColor = True
        '
        'chkEnableStudentShortLeave
        '
        Me.chkEnableStudentShortLeave.AutoSize = True
        Me.chkEnableStudentShortLeave.Location = New System.Drawing.Point(15, 135)
        Me.chkEnableStudentShortLeave.Name = "chkEnableStudentShortLeave"
        Me.chkEnableStudentShortLeave.TabIndex = 6
        Me.chkEnableStudentShortLeave.Tag = "EnableStudentShortLeave"
        Me.chkEnableStudentShortLeave.Text = "Ενεργοποίηση του κουμπιού «Αποχώρηση» μαθητών στην αρχική οθόνη"
        Me.chkEnableStudentShortLeave.UseVisualStyleBackColor = True
        '
        'chkShowMessageForNoAbsence
        '
        Me.chkShowMessageForNoAbsence.AutoSize = True
        Me.chkShowMessageForNoAbsence.Location = New System.Drawing.Point(15, 165)
        Me.chkShowMessageForNoAbsence.Name = "chkShowMessageForNoAbsence"
        Me.chkShowMessageForNoAbsence.TabIndex = 7
        Me.chkShowMessageForNoAbsence.Tag = "ShowMessageForNoAbsence"
        Me.chkShowMessageForNoAbsence.Text = "Ειδοποίηση στην είσοδο για μη καταχωρημένες απουσίες της προηγούμενης μέρας"
        Me.chkShowMessageForNoAbsence.UseVisualStyleBackColor = True
        '
        'chkShowMessageForNoTaughtMaterial
        '
        Me.chkShowMessageForNoTaughtMaterial.AutoSize = True
        Me.chkShowMessageForNoTaughtMaterial.Location = New System.Drawing.Point(15, 195)
        Me.chkShowMessageForNoTaughtMaterial.Name = "chkShowMessageForNoTaughtMaterial"
        Me.chkShowMessageForNoTaughtMaterial.TabIndex = 8
        Me.chkShowMessageForNoTaughtMaterial.Tag = "ShowMessageForNoTaughtMaterial"
        Me.chkShowMessageForNoTaughtMaterial.Text = "Ειδοποίηση στην είσοδο για μη καταχωρημένη διδαχθείσα ύλη της προηγούμενης μέρας"
        Me.chkShowMessageForNoTaughtMaterial.UseVisualStyleBackColor = True
        '
        'chkAllowSeaToViewAllClasses
        '
        Me.chkAllowSeaToViewAllClasses.AutoSize = True
        Me.chkAllowSeaToViewAllClasses.Location = New System.Drawing.Point(15, 225)
        Me.chkAllowSeaToViewAllClasses.Name = "chkAllowSeaToViewAllClasses"
        Me.chkAllowSeaToViewAllClasses.TabIndex = 9
        Me.chkAllowSeaToViewAllClasses.Tag = "AllowSeaToViewAllClasses"
        Me.chkAllowSeaToViewAllClasses.Text = "Ο Σ.Ε.Α. βλέπει όλα τα τμήματα και όχι μόνο αυτά που του έχουν ανατεθεί"
        Me.chkAllowSeaToViewAllClasses.UseVisualStyleBackColor = True
        '
        'chkAllowMoreThanOneClassPerYT
        '
        Me.chkAllowMoreThanOneClassPerYT.AutoSize = True
        Me.chkAllowMoreThanOneClassPerYT.Location = New System.Drawing.Point(15, 255)
        Me.chkAllowMoreThanOneClassPerYT.Name = "chkAllowMoreThanOneClassPerYT"
        Me.chkAllowMoreThanOneClassPerYT.TabIndex = 10
        Me.chkAllowMoreThanOneClassPerYT.Tag = "AllowMoreThanOneClassPerYT"
        Me.chkAllowMoreThanOneClassPerYT.Text = "Επιτρέπεται η ανάθεση περισσότερων από ένα τμημάτων σε Υπεύθυνο Καθηγητή Τμήματος"
        Me.chkAllowMoreThanOneClassPerYT.UseVisualStyleBackColor = True
        '
        'TabPage1
        '
        Me.TabPage1.AutoScroll = True
        Me.TabPage1.Controls.Add(Me.chkAllowMoreThanOneClassPerYT)
        Me.TabPage1.Controls.Add(Me.chkAllowSeaToViewAllClasses)
        Me.TabPage1.Controls.Add(Me.chkShowMessageForNoTaughtMaterial)
        Me.TabPage1.Controls.Add(Me.chkShowMessageForNoAbsence)
        Me.TabPage1.Controls.Add(Me.chkEnableStudentShortLeave)
        Me.TabPage1.Controls.Add(Me.chkEnableFaultReport)
        Me.TabPage1.Controls.Add(Me.chkSEW)
        Me.TabPage1.Controls.Add(Me.nudAM_Length)
        Me.TabPage1.Controls.Add(Me.lblAM_Length)
        Me.TabPage1.Controls.Add(Me.nudTimeOut)
        Me.TabPage1.Controls.Add(Me.lblTimeOut)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(912, 451)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Γενικά"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lblDays2Lock
        '
        Me.lblDays2Lock.AutoSize = True
        Me.lblDays2Lock.Location = New System.Drawing.Point(15, 18)
        Me.lblDays2Lock.Name = "lblDays2Lock"
        Me.lblDays2Lock.TabIndex = 0
        Me.lblDays2Lock.Text = "Κλείδωμα απουσιών μετά από τόσες εργάσιμες μέρες (0 = χωρίς κλείδωμα):"
        '
        'nudDays2Lock
        '
        Me.nudDays2Lock.Location = New System.Drawing.Point(580, 15)
        Me.nudDays2Lock.Maximum = New Decimal(New Integer() {365, 0, 0, 0})
        Me.nudDays2Lock.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudDays2Lock.Name = "nudDays2Lock"
        Me.nudDays2Lock.Size = New System.Drawing.Size(90, 23)
        Me.nudDays2Lock.TabIndex = 1
        Me.nudDays2Lock.Tag = "Days2Lock"
        '
        'chkExcusePermit
        '
        Me.chkExcusePermit.AutoSize = True
        Me.chkExcusePermit.Location = New System.Drawing.Point(15, 45)
        Me.chkExcusePermit.Name = "chkExcusePermit"
        Me.chkExcusePermit.TabIndex = 2
        Me.chkExcusePermit.Tag = "ExcusePermit"
        Me.chkExcusePermit.Text = "Εμφάνιση της στήλης «Άδ. Εξ.» (άδεια εξόδου) στις απουσίες"
        Me.chkExcusePermit.UseVisualStyleBackColor = True
        '
        'chkUniform
        '
        Me.chkUniform.AutoSize = True
        Me.chkUniform.Location = New System.Drawing.Point(15, 75)
        Me.chkUniform.Name = "chkUniform"
        Me.chkUniform.TabIndex = 3
        Me.chkUniform.Tag = "Uniform"
        Me.chkUniform.Text = "Εμφάνιση της στήλης «Στολή» στις απουσίες"
        Me.chkUniform.UseVisualStyleBackColor = True
        '
        'chkDisturb
        '
        Me.chkDisturb.AutoSize = True
        Me.chkDisturb.Location = New System.Drawing.Point(15, 105)
        Me.chkDisturb.Name = "chkDisturb"
        Me.chkDisturb.TabIndex = 4
        Me.chkDisturb.Tag = "Disturb"
        Me.chkDisturb.Text = "Εμφάνιση της στήλης «Ενόχληση» στις απουσίες"
        Me.chkDisturb.UseVisualStyleBackColor = True
        '
        'chkGoneToActivity
        '
        Me.chkGoneToActivity.AutoSize = True
        Me.chkGoneToActivity.Location = New System.Drawing.Point(15, 135)
        Me.chkGoneToActivity.Name = "chkGoneToActivity"
        Me.chkGoneToActivity.TabIndex = 5
        Me.chkGoneToActivity.Tag = "GoneToActivity"
        Me.chkGoneToActivity.Text = "Εμφάνιση της στήλης «Δραστ.» (σε δραστηριότητα) στις απουσίες"
        Me.chkGoneToActivity.UseVisualStyleBackColor = True
        '
        'chkdisableautoabsence
        '
        Me.chkdisableautoabsence.AutoSize = True
        Me.chkdisableautoabsence.Location = New System.Drawing.Point(15, 165)
        Me.chkdisableautoabsence.Name = "chkdisableautoabsence"
        Me.chkdisableautoabsence.TabIndex = 6
        Me.chkdisableautoabsence.Tag = "disableautoabsence"
        Me.chkdisableautoabsence.Text = "Απενεργοποίηση της αυτόματης καταχώρησης απουσιών στη δεύτερη ώρα δίωρου"
        Me.chkdisableautoabsence.UseVisualStyleBackColor = True
        '
        'lblTmhmaIncrease
        '
        Me.lblTmhmaIncrease.AutoSize = True
        Me.lblTmhmaIncrease.Location = New System.Drawing.Point(15, 198)
        Me.lblTmhmaIncrease.Name = "lblTmhmaIncrease"
        Me.lblTmhmaIncrease.TabIndex = 7
        Me.lblTmhmaIncrease.Text = "Επιπλέον πλάτος της στήλης «ΤΜΗΜΑ» στην εκτύπωση απουσιών:"
        '
        'nudTmhmaIncrease
        '
        Me.nudTmhmaIncrease.Location = New System.Drawing.Point(580, 195)
        Me.nudTmhmaIncrease.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.nudTmhmaIncrease.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudTmhmaIncrease.Name = "nudTmhmaIncrease"
        Me.nudTmhmaIncrease.Size = New System.Drawing.Size(90, 23)
        Me.nudTmhmaIncrease.TabIndex = 8
        Me.nudTmhmaIncrease.Tag = "TmhmaIncrease"
        '
        'chkYTSendSMS
        '
        Me.chkYTSendSMS.AutoSize = True
        Me.chkYTSendSMS.Location = New System.Drawing.Point(15, 225)
        Me.chkYTSendSMS.Name = "chkYTSendSMS"
        Me.chkYTSendSMS.TabIndex = 9
        Me.chkYTSendSMS.Tag = "YTSendSMS"
        Me.chkYTSendSMS.Text = "Ο Υπεύθυνος Καθηγητής Τμήματος μπορεί να στέλνει SMS από τα στοιχεία απουσιών μαθητή"
        Me.chkYTSendSMS.UseVisualStyleBackColor = True
        '
        'chkPrintDailyAbsence_DoNotDisplayKanenas_Default
        '
        Me.chkPrintDailyAbsence_DoNotDisplayKanenas_Default.AutoSize = True
        Me.chkPrintDailyAbsence_DoNotDisplayKanenas_Default.Location = New System.Drawing.Point(15, 255)
        Me.chkPrintDailyAbsence_DoNotDisplayKanenas_Default.Name = "chkPrintDailyAbsence_DoNotDisplayKanenas_Default"
        Me.chkPrintDailyAbsence_DoNotDisplayKanenas_Default.TabIndex = 10
        Me.chkPrintDailyAbsence_DoNotDisplayKanenas_Default.Tag = "PrintDailyAbsence_DoNotDisplayKanenas_Default"
        Me.chkPrintDailyAbsence_DoNotDisplayKanenas_Default.Text = "Στην ημερήσια αναφορά να μην εμφανίζονται οι καταχωρήσεις «Κανένας» (προεπιλογή)"
        Me.chkPrintDailyAbsence_DoNotDisplayKanenas_Default.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.AutoScroll = True
        Me.TabPage2.Controls.Add(Me.chkPrintDailyAbsence_DoNotDisplayKanenas_Default)
        Me.TabPage2.Controls.Add(Me.chkYTSendSMS)
        Me.TabPage2.Controls.Add(Me.nudTmhmaIncrease)
        Me.TabPage2.Controls.Add(Me.lblTmhmaIncrease)
        Me.TabPage2.Controls.Add(Me.chkdisableautoabsence)
        Me.TabPage2.Controls.Add(Me.chkGoneToActivity)
        Me.TabPage2.Controls.Add(Me.chkDisturb)
        Me.TabPage2.Controls.Add(Me.chkUniform)
        Me.TabPage2.Controls.Add(Me.chkExcusePermit)
        Me.TabPage2.Controls.Add(Me.nudDays2Lock)
        Me.TabPage2.Controls.Add(Me.lblDays2Lock)
        Me.TabPage2.Location = New System.Drawing.Point(4, 25)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(912, 451)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Απουσίες"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'lblDelayType
        '
        Me.lblDelayType.AutoSize = True
        Me.lblDelayType.Location = New System.Drawing.Point(15, 18)
        Me.lblDelayType.Name = "lblDelayType"
        Me.lblDelayType.TabIndex = 0
        Me.lblDelayType.Text = "Τρόπος υπολογισμού απουσίας από καθυστερήσεις:"
        '
        'cbDelayType
        '
        Me.cbDelayType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDelayType.FormattingEnabled = True
        Me.cbDelayType.Items.AddRange(New Object() {"1 - Ανά λεπτά καθυστέρησης", "0 - Ανά πλήθος καθυστερήσεων"})
        Me.cbDelayType.Location = New System.Drawing.Point(580, 15)
        Me.cbDelayType.Name = "cbDelayType"
        Me.cbDelayType.Size = New System.Drawing.Size(300, 24)
        Me.cbDelayType.TabIndex = 1
        Me.cbDelayType.Tag = "DelayType"
        '
        'lblDelayCount
        '
        Me.lblDelayCount.AutoSize = True
        Me.lblDelayCount.Location = New System.Drawing.Point(15, 48)
        Me.lblDelayCount.Name = "lblDelayCount"
        Me.lblDelayCount.TabIndex = 2
        Me.lblDelayCount.Text = "Λεπτά ή πλήθος καθυστερήσεων που αντιστοιχούν σε μία απουσία:"
        '
        'nudDelayCount
        '
        Me.nudDelayCount.Location = New System.Drawing.Point(580, 45)
        Me.nudDelayCount.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudDelayCount.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudDelayCount.Name = "nudDelayCount"
        Me.nudDelayCount.Size = New System.Drawing.Size(90, 23)
        Me.nudDelayCount.TabIndex = 3
        Me.nudDelayCount.Tag = "DelayCount"
        '
        'chkDelayManagement
        '
        Me.chkDelayManagement.AutoSize = True
        Me.chkDelayManagement.Location = New System.Drawing.Point(15, 75)
        Me.chkDelayManagement.Name = "chkDelayManagement"
        Me.chkDelayManagement.TabIndex = 4
        Me.chkDelayManagement.Tag = "DelayManagement"
        Me.chkDelayManagement.Text = "Διαχείριση καθυστερήσεων με βάση το σύνολο των λεπτών (ειδοποίηση του Υπεύθυνου Β.Δ.)"
        Me.chkDelayManagement.UseVisualStyleBackColor = True
        '
        'chkAbsence_DelayDoNotWarnAtLoad
        '
        Me.chkAbsence_DelayDoNotWarnAtLoad.AutoSize = True
        Me.chkAbsence_DelayDoNotWarnAtLoad.Location = New System.Drawing.Point(15, 105)
        Me.chkAbsence_DelayDoNotWarnAtLoad.Name = "chkAbsence_DelayDoNotWarnAtLoad"
        Me.chkAbsence_DelayDoNotWarnAtLoad.TabIndex = 5
        Me.chkAbsence_DelayDoNotWarnAtLoad.Tag = "Absence_DelayDoNotWarnAtLoad"
        Me.chkAbsence_DelayDoNotWarnAtLoad.Text = "Να μην εμφανίζεται η ειδοποίηση καθυστερήσεων κατά την είσοδο στο πρόγραμμα"
        Me.chkAbsence_DelayDoNotWarnAtLoad.UseVisualStyleBackColor = True
        '
        'lblDelayMinutes
        '
        Me.lblDelayMinutes.AutoSize = True
        Me.lblDelayMinutes.Location = New System.Drawing.Point(15, 138)
        Me.lblDelayMinutes.Name = "lblDelayMinutes"
        Me.lblDelayMinutes.TabIndex = 6
        Me.lblDelayMinutes.Text = "Σύνολο λεπτών καθυστέρησης για παραπομπή:"
        '
        'nudDelayMinutes
        '
        Me.nudDelayMinutes.Location = New System.Drawing.Point(580, 135)
        Me.nudDelayMinutes.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.nudDelayMinutes.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudDelayMinutes.Name = "nudDelayMinutes"
        Me.nudDelayMinutes.Size = New System.Drawing.Size(90, 23)
        Me.nudDelayMinutes.TabIndex = 7
        Me.nudDelayMinutes.Tag = "DelayMinutes"
        '
        'lblDelayTotal
        '
        Me.lblDelayTotal.AutoSize = True
        Me.lblDelayTotal.Location = New System.Drawing.Point(15, 168)
        Me.lblDelayTotal.Name = "lblDelayTotal"
        Me.lblDelayTotal.TabIndex = 8
        Me.lblDelayTotal.Text = "Πλήθος καθυστερήσεων για παραπομπή:"
        '
        'nudDelayTotal
        '
        Me.nudDelayTotal.Location = New System.Drawing.Point(580, 165)
        Me.nudDelayTotal.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudDelayTotal.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudDelayTotal.Name = "nudDelayTotal"
        Me.nudDelayTotal.Size = New System.Drawing.Size(90, 23)
        Me.nudDelayTotal.TabIndex = 9
        Me.nudDelayTotal.Tag = "DelayTotal"
        '
        'lblDelay2Count
        '
        Me.lblDelay2Count.AutoSize = True
        Me.lblDelay2Count.Location = New System.Drawing.Point(15, 198)
        Me.lblDelay2Count.Name = "lblDelay2Count"
        Me.lblDelay2Count.TabIndex = 10
        Me.lblDelay2Count.Text = "Όριο καθυστερήσεων που μετρούν στα σύνολα (0 = χωρίς όριο):"
        '
        'nudDelay2Count
        '
        Me.nudDelay2Count.Location = New System.Drawing.Point(580, 195)
        Me.nudDelay2Count.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudDelay2Count.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudDelay2Count.Name = "nudDelay2Count"
        Me.nudDelay2Count.Size = New System.Drawing.Size(90, 23)
        Me.nudDelay2Count.TabIndex = 11
        Me.nudDelay2Count.Tag = "Delay2Count"
        '
        'TabPage3
        '
        Me.TabPage3.AutoScroll = True
        Me.TabPage3.Controls.Add(Me.nudDelay2Count)
        Me.TabPage3.Controls.Add(Me.lblDelay2Count)
        Me.TabPage3.Controls.Add(Me.nudDelayTotal)
        Me.TabPage3.Controls.Add(Me.lblDelayTotal)
        Me.TabPage3.Controls.Add(Me.nudDelayMinutes)
        Me.TabPage3.Controls.Add(Me.lblDelayMinutes)
        Me.TabPage3.Controls.Add(Me.chkAbsence_DelayDoNotWarnAtLoad)
        Me.TabPage3.Controls.Add(Me.chkDelayManagement)
        Me.TabPage3.Controls.Add(Me.nudDelayCount)
        Me.TabPage3.Controls.Add(Me.lblDelayCount)
        Me.TabPage3.Controls.Add(Me.cbDelayType)
        Me.TabPage3.Controls.Add(Me.lblDelayType)
        Me.TabPage3.Location = New System.Drawing.Point(4, 25)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(912, 451)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Καθυστερήσεις"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'chkExcusePermit_ShowTeacherSign
        '
        Me.chkExcusePermit_ShowTeacherSign.AutoSize = True
        Me.chkExcusePermit_ShowTeacherSign.Location = New System.Drawing.Point(15, 15)
        Me.chkExcusePermit_ShowTeacherSign.Name = "chkExcusePermit_ShowTeacherSign"
        Me.chkExcusePermit_ShowTeacherSign.TabIndex = 0
        Me.chkExcusePermit_ShowTeacherSign.Tag = "ExcusePermit_ShowTeacherSign"
        Me.chkExcusePermit_ShowTeacherSign.Text = "Εκτύπωση υπογραφής καθηγητή στην άδεια εξόδου"
        Me.chkExcusePermit_ShowTeacherSign.UseVisualStyleBackColor = True
        '
        'chkExcusePermit_ShowTeacherAbMess
        '
        Me.chkExcusePermit_ShowTeacherAbMess.AutoSize = True
        Me.chkExcusePermit_ShowTeacherAbMess.Location = New System.Drawing.Point(15, 45)
        Me.chkExcusePermit_ShowTeacherAbMess.Name = "chkExcusePermit_ShowTeacherAbMess"
        Me.chkExcusePermit_ShowTeacherAbMess.TabIndex = 1
        Me.chkExcusePermit_ShowTeacherAbMess.Tag = "ExcusePermit_ShowTeacherAbMess"
        Me.chkExcusePermit_ShowTeacherAbMess.Text = "Εκτύπωση μηνύματος απουσίας για τον καθηγητή στην άδεια εξόδου"
        Me.chkExcusePermit_ShowTeacherAbMess.UseVisualStyleBackColor = True
        '
        'chkShowBDNameInExcusePermitOut
        '
        Me.chkShowBDNameInExcusePermitOut.AutoSize = True
        Me.chkShowBDNameInExcusePermitOut.Location = New System.Drawing.Point(15, 75)
        Me.chkShowBDNameInExcusePermitOut.Name = "chkShowBDNameInExcusePermitOut"
        Me.chkShowBDNameInExcusePermitOut.TabIndex = 2
        Me.chkShowBDNameInExcusePermitOut.Tag = "ShowBDNameInExcusePermitOut"
        Me.chkShowBDNameInExcusePermitOut.Text = "Εκτύπωση του ονόματος του Β.Δ. στην άδεια εξόδου"
        Me.chkShowBDNameInExcusePermitOut.UseVisualStyleBackColor = True
        '
        'chkExcusePermitOutonly1Copy
        '
        Me.chkExcusePermitOutonly1Copy.AutoSize = True
        Me.chkExcusePermitOutonly1Copy.Location = New System.Drawing.Point(15, 105)
        Me.chkExcusePermitOutonly1Copy.Name = "chkExcusePermitOutonly1Copy"
        Me.chkExcusePermitOutonly1Copy.TabIndex = 3
        Me.chkExcusePermitOutonly1Copy.Tag = "ExcusePermitOutonly1Copy"
        Me.chkExcusePermitOutonly1Copy.Text = "Εκτύπωση ενός μόνο αντιτύπου της άδειας εξόδου"
        Me.chkExcusePermitOutonly1Copy.UseVisualStyleBackColor = True
        '
        'chkExcusePermitINonly1Copy
        '
        Me.chkExcusePermitINonly1Copy.AutoSize = True
        Me.chkExcusePermitINonly1Copy.Location = New System.Drawing.Point(15, 135)
        Me.chkExcusePermitINonly1Copy.Name = "chkExcusePermitINonly1Copy"
        Me.chkExcusePermitINonly1Copy.TabIndex = 4
        Me.chkExcusePermitINonly1Copy.Tag = "ExcusePermitINonly1Copy"
        Me.chkExcusePermitINonly1Copy.Text = "Εκτύπωση ενός μόνο αντιτύπου της άδειας εισόδου"
        Me.chkExcusePermitINonly1Copy.UseVisualStyleBackColor = True
        '
        'lblExcusePermit_In_Note
        '
        Me.lblExcusePermit_In_Note.AutoSize = True
        Me.lblExcusePermit_In_Note.Location = New System.Drawing.Point(15, 168)
        Me.lblExcusePermit_In_Note.Name = "lblExcusePermit_In_Note"
        Me.lblExcusePermit_In_Note.TabIndex = 5
        Me.lblExcusePermit_In_Note.Text = "Σημείωση στην άδεια εισόδου:"
        '
        'txtExcusePermit_In_Note
        '
        Me.txtExcusePermit_In_Note.Location = New System.Drawing.Point(580, 165)
        Me.txtExcusePermit_In_Note.Multiline = True
        Me.txtExcusePermit_In_Note.Name = "txtExcusePermit_In_Note"
        Me.txtExcusePermit_In_Note.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtExcusePermit_In_Note.Size = New System.Drawing.Size(230, 80)
        Me.txtExcusePermit_In_Note.TabIndex = 6
        Me.txtExcusePermit_In_Note.Tag = "ExcusePermit_In_Note"
        '
        'TabPage4
        '
        Me.TabPage4.AutoScroll = True
        Me.TabPage4.Controls.Add(Me.txtExcusePermit_In_Note)
        Me.TabPage4.Controls.Add(Me.lblExcusePermit_In_Note)
        Me.TabPage4.Controls.Add(Me.chkExcusePermitINonly1Copy)
        Me.TabPage4.Controls.Add(Me.chkExcusePermitOutonly1Copy)
        Me.TabPage4.Controls.Add(Me.chkShowBDNameInExcusePermitOut)
        Me.TabPage4.Controls.Add(Me.chkExcusePermit_ShowTeacherAbMess)
        Me.TabPage4.Controls.Add(Me.chkExcusePermit_ShowTeacherSign)
        Me.TabPage4.Location = New System.Drawing.Point(4, 25)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(912, 451)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Άδειες Εξόδου/Εισόδου"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'lblSub_ExoBD
        '
        Me.lblSub_ExoBD.AutoSize = True
        Me.lblSub_ExoBD.Location = New System.Drawing.Point(15, 18)
        Me.lblSub_ExoBD.Name = "lblSub_ExoBD"
        Me.lblSub_ExoBD.TabIndex = 0
        Me.lblSub_ExoBD.Text = "Κείμενο για περίοδο χωρίς αναπληρωτή (έξω στον Β.Δ.):"
        '
        'txtSub_ExoBD
        '
        Me.txtSub_ExoBD.Location = New System.Drawing.Point(580, 15)
        Me.txtSub_ExoBD.Name = "txtSub_ExoBD"
        Me.txtSub_ExoBD.Size = New System.Drawing.Size(230, 23)
        Me.txtSub_ExoBD.TabIndex = 1
        Me.txtSub_ExoBD.Tag = "Sub_ExoBD"
        '
        'chkAutoFirstLast
        '
        Me.chkAutoFirstLast.AutoSize = True
        Me.chkAutoFirstLast.Location = New System.Drawing.Point(15, 45)
        Me.chkAutoFirstLast.Name = "chkAutoFirstLast"
        Me.chkAutoFirstLast.TabIndex = 2
        Me.chkAutoFirstLast.Tag = "AutoFirstLast"
        Me.chkAutoFirstLast.Text = "Αυτόματες αναπληρώσεις και στην πρώτη και στην τελευταία περίοδο"
        Me.chkAutoFirstLast.UseVisualStyleBackColor = True
        '
        'chkTransferSubs
        '
        Me.chkTransferSubs.AutoSize = True
        Me.chkTransferSubs.Location = New System.Drawing.Point(15, 75)
        Me.chkTransferSubs.Name = "chkTransferSubs"
        Me.chkTransferSubs.TabIndex = 3
        Me.chkTransferSubs.Tag = "TransferSubs"
        Me.chkTransferSubs.Text = "Μεταφορά των οφειλόμενων αναπληρώσεων από εβδομάδα σε εβδομάδα"
        Me.chkTransferSubs.UseVisualStyleBackColor = True
        '
        'chkCoChangesAllowed
        '
        Me.chkCoChangesAllowed.AutoSize = True
        Me.chkCoChangesAllowed.Location = New System.Drawing.Point(15, 105)
        Me.chkCoChangesAllowed.Name = "chkCoChangesAllowed"
        Me.chkCoChangesAllowed.TabIndex = 4
        Me.chkCoChangesAllowed.Tag = "CoChangesAllowed"
        Me.chkCoChangesAllowed.Text = "Επιτρέπονται οι αλλαγές περιόδων μεταξύ καθηγητών"
        Me.chkCoChangesAllowed.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.AutoScroll = True
        Me.TabPage5.Controls.Add(Me.chkCoChangesAllowed)
        Me.TabPage5.Controls.Add(Me.chkTransferSubs)
        Me.TabPage5.Controls.Add(Me.chkAutoFirstLast)
        Me.TabPage5.Controls.Add(Me.txtSub_ExoBD)
        Me.TabPage5.Controls.Add(Me.lblSub_ExoBD)
        Me.TabPage5.Location = New System.Drawing.Point(4, 25)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(912, 451)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Αντικαταστάσεις"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'lblPeopleAllowdToEnterActivities
        '
        Me.lblPeopleAllowdToEnterActivities.AutoSize = True
        Me.lblPeopleAllowdToEnterActivities.Location = New System.Drawing.Point(15, 18)
        Me.lblPeopleAllowdToEnterActivities.Name = "lblPeopleAllowdToEnterActivities"
        Me.lblPeopleAllowdToEnterActivities.TabIndex = 0
        Me.lblPeopleAllowdToEnterActivities.Text = "Ποιοι καταχωρούν δραστηριότητες:"
        '
        'cbPeopleAllowdToEnterActivities
        '
        Me.cbPeopleAllowdToEnterActivities.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPeopleAllowdToEnterActivities.FormattingEnabled = True
        Me.cbPeopleAllowdToEnterActivities.Items.AddRange(New Object() {"0 - Όλοι οι καθηγητές", "1 - ΒΔ, ΒΔΑ και Διευθυντής", "2 - ΒΔΑ και Διευθυντής", "3 - Μόνο ο Διευθυντής"})
        Me.cbPeopleAllowdToEnterActivities.Location = New System.Drawing.Point(580, 15)
        Me.cbPeopleAllowdToEnterActivities.Name = "cbPeopleAllowdToEnterActivities"
        Me.cbPeopleAllowdToEnterActivities.Size = New System.Drawing.Size(300, 24)
        Me.cbPeopleAllowdToEnterActivities.TabIndex = 1
        Me.cbPeopleAllowdToEnterActivities.Tag = "PeopleAllowdToEnterActivities"
        '
        'chkForbitAddActivity
        '
        Me.chkForbitAddActivity.AutoSize = True
        Me.chkForbitAddActivity.Location = New System.Drawing.Point(15, 45)
        Me.chkForbitAddActivity.Name = "chkForbitAddActivity"
        Me.chkForbitAddActivity.TabIndex = 2
        Me.chkForbitAddActivity.Tag = "ForbitAddActivity"
        Me.chkForbitAddActivity.Text = "Απαγόρευση προσθήκης νέων υποκατηγοριών δραστηριοτήτων"
        Me.chkForbitAddActivity.UseVisualStyleBackColor = True
        '
        'chkDDKPrintDescription
        '
        Me.chkDDKPrintDescription.AutoSize = True
        Me.chkDDKPrintDescription.Location = New System.Drawing.Point(15, 75)
        Me.chkDDKPrintDescription.Name = "chkDDKPrintDescription"
        Me.chkDDKPrintDescription.TabIndex = 3
        Me.chkDDKPrintDescription.Tag = "DDKPrintDescription"
        Me.chkDDKPrintDescription.Text = "Εκτύπωση των περιγραφών Δ.Δ.Κ. σε νέα σελίδα"
        Me.chkDDKPrintDescription.UseVisualStyleBackColor = True
        '
        'TabPage6
        '
        Me.TabPage6.AutoScroll = True
        Me.TabPage6.Controls.Add(Me.chkDDKPrintDescription)
        Me.TabPage6.Controls.Add(Me.chkForbitAddActivity)
        Me.TabPage6.Controls.Add(Me.cbPeopleAllowdToEnterActivities)
        Me.TabPage6.Controls.Add(Me.lblPeopleAllowdToEnterActivities)
        Me.TabPage6.Location = New System.Drawing.Point(4, 25)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(912, 451)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "Δραστηριότητες"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'chkMulTests
        '
        Me.chkMulTests.AutoSize = True
        Me.chkMulTests.Location = New System.Drawing.Point(15, 15)
        Me.chkMulTests.Name = "chkMulTests"
        Me.chkMulTests.TabIndex = 0
        Me.chkMulTests.Tag = "MulTests"
        Me.chkMulTests.Text = "Απαγόρευση δεύτερου διαγωνίσματος για μαθητές που έχουν ήδη διαγώνισμα (αλλιώς ερώτηση)"
        Me.chkMulTests.UseVisualStyleBackColor = True
        '
        'chkNoContiniousTests
        '
        Me.chkNoContiniousTests.AutoSize = True
        Me.chkNoContiniousTests.Location = New System.Drawing.Point(15, 45)
        Me.chkNoContiniousTests.Name = "chkNoContiniousTests"
        Me.chkNoContiniousTests.TabIndex = 1
        Me.chkNoContiniousTests.Tag = "NoContiniousTests"
        Me.chkNoContiniousTests.Text = "Έλεγχος συνεχόμενων διαγωνισμάτων στο ίδιο τμήμα και μάθημα"
        Me.chkNoContiniousTests.UseVisualStyleBackColor = True
        '
        'lblNoOfContiniousTestsDays
        '
        Me.lblNoOfContiniousTestsDays.AutoSize = True
        Me.lblNoOfContiniousTestsDays.Location = New System.Drawing.Point(15, 78)
        Me.lblNoOfContiniousTestsDays.Name = "lblNoOfContiniousTestsDays"
        Me.lblNoOfContiniousTestsDays.TabIndex = 2
        Me.lblNoOfContiniousTestsDays.Text = "Μέγιστο πλήθος συνεχόμενων περιόδων με διαγώνισμα:"
        '
        'nudNoOfContiniousTestsDays
        '
        Me.nudNoOfContiniousTestsDays.Location = New System.Drawing.Point(580, 75)
        Me.nudNoOfContiniousTestsDays.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.nudNoOfContiniousTestsDays.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudNoOfContiniousTestsDays.Name = "nudNoOfContiniousTestsDays"
        Me.nudNoOfContiniousTestsDays.Size = New System.Drawing.Size(90, 23)
        Me.nudNoOfContiniousTestsDays.TabIndex = 3
        Me.nudNoOfContiniousTestsDays.Tag = "NoOfContiniousTestsDays"
        '
        'lblNoOfContiniousTestsDiora
        '
        Me.lblNoOfContiniousTestsDiora.AutoSize = True
        Me.lblNoOfContiniousTestsDiora.Location = New System.Drawing.Point(15, 108)
        Me.lblNoOfContiniousTestsDiora.Name = "lblNoOfContiniousTestsDiora"
        Me.lblNoOfContiniousTestsDiora.TabIndex = 4
        Me.lblNoOfContiniousTestsDiora.Text = "Μέγιστο πλήθος συνεχόμενων δίωρων με διαγώνισμα:"
        '
        'nudNoOfContiniousTestsDiora
        '
        Me.nudNoOfContiniousTestsDiora.Location = New System.Drawing.Point(580, 105)
        Me.nudNoOfContiniousTestsDiora.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.nudNoOfContiniousTestsDiora.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudNoOfContiniousTestsDiora.Name = "nudNoOfContiniousTestsDiora"
        Me.nudNoOfContiniousTestsDiora.Size = New System.Drawing.Size(90, 23)
        Me.nudNoOfContiniousTestsDiora.TabIndex = 5
        Me.nudNoOfContiniousTestsDiora.Tag = "NoOfContiniousTestsDiora"
        '
        'lblNoOfTestsPerWeek
        '
        Me.lblNoOfTestsPerWeek.AutoSize = True
        Me.lblNoOfTestsPerWeek.Location = New System.Drawing.Point(15, 138)
        Me.lblNoOfTestsPerWeek.Name = "lblNoOfTestsPerWeek"
        Me.lblNoOfTestsPerWeek.TabIndex = 6
        Me.lblNoOfTestsPerWeek.Text = "Μέγιστο πλήθος διαγωνισμάτων ανά μαθητή ανά εβδομάδα (0 = χωρίς όριο):"
        '
        'nudNoOfTestsPerWeek
        '
        Me.nudNoOfTestsPerWeek.Location = New System.Drawing.Point(580, 135)
        Me.nudNoOfTestsPerWeek.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.nudNoOfTestsPerWeek.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudNoOfTestsPerWeek.Name = "nudNoOfTestsPerWeek"
        Me.nudNoOfTestsPerWeek.Size = New System.Drawing.Size(90, 23)
        Me.nudNoOfTestsPerWeek.TabIndex = 7
        Me.nudNoOfTestsPerWeek.Tag = "NoOfTestsPerWeek"
        '
        'lbltstRetDateChangeAllow
        '
        Me.lbltstRetDateChangeAllow.AutoSize = True
        Me.lbltstRetDateChangeAllow.Location = New System.Drawing.Point(15, 168)
        Me.lbltstRetDateChangeAllow.Name = "lbltstRetDateChangeAllow"
        Me.lbltstRetDateChangeAllow.TabIndex = 8
        Me.lbltstRetDateChangeAllow.Text = "Αλλαγή ημερομηνίας επιστροφής μέχρι τόσες μέρες πίσω (0 = χωρίς όριο):"
        '
        'nudtstRetDateChangeAllow
        '
        Me.nudtstRetDateChangeAllow.Location = New System.Drawing.Point(580, 165)
        Me.nudtstRetDateChangeAllow.Maximum = New Decimal(New Integer() {365, 0, 0, 0})
        Me.nudtstRetDateChangeAllow.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudtstRetDateChangeAllow.Name = "nudtstRetDateChangeAllow"
        Me.nudtstRetDateChangeAllow.Size = New System.Drawing.Size(90, 23)
        Me.nudtstRetDateChangeAllow.TabIndex = 9
        Me.nudtstRetDateChangeAllow.Tag = "tstRetDateChangeAllow"
        '
        'chktstViewAllNotReturned
        '
        Me.chktstViewAllNotReturned.AutoSize = True
        Me.chktstViewAllNotReturned.Location = New System.Drawing.Point(15, 195)
        Me.chktstViewAllNotReturned.Name = "chktstViewAllNotReturned"
        Me.chktstViewAllNotReturned.TabIndex = 10
        Me.chktstViewAllNotReturned.Tag = "tstViewAllNotReturned"
        Me.chktstViewAllNotReturned.Text = "Εμφάνιση όλων των διαγωνισμάτων που δεν έχουν επιστραφεί"
        Me.chktstViewAllNotReturned.UseVisualStyleBackColor = True
        '
        'TabPage7
        '
        Me.TabPage7.AutoScroll = True
        Me.TabPage7.Controls.Add(Me.chktstViewAllNotReturned)
        Me.TabPage7.Controls.Add(Me.nudtstRetDateChangeAllow)
        Me.TabPage7.Controls.Add(Me.lbltstRetDateChangeAllow)
        Me.TabPage7.Controls.Add(Me.nudNoOfTestsPerWeek)
        Me.TabPage7.Controls.Add(Me.lblNoOfTestsPerWeek)
        Me.TabPage7.Controls.Add(Me.nudNoOfContiniousTestsDiora)
        Me.TabPage7.Controls.Add(Me.lblNoOfContiniousTestsDiora)
        Me.TabPage7.Controls.Add(Me.nudNoOfContiniousTestsDays)
        Me.TabPage7.Controls.Add(Me.lblNoOfContiniousTestsDays)
        Me.TabPage7.Controls.Add(Me.chkNoContiniousTests)
        Me.TabPage7.Controls.Add(Me.chkMulTests)
        Me.TabPage7.Location = New System.Drawing.Point(4, 25)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage7.Size = New System.Drawing.Size(912, 451)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "Διαγωνίσματα"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'lblCardToPrint
        '
        Me.lblCardToPrint.AutoSize = True
        Me.lblCardToPrint.Location = New System.Drawing.Point(15, 18)
        Me.lblCardToPrint.Name = "lblCardToPrint"
        Me.lblCardToPrint.TabIndex = 0
        Me.lblCardToPrint.Text = "Έντυπο εγγραφής:"
        '
        'cbCardToPrint
        '
        Me.cbCardToPrint.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCardToPrint.FormattingEnabled = True
        Me.cbCardToPrint.Items.AddRange(New Object() {"0 - Γενικό έντυπο", "1 - Γυμνασίου", "2 - Λυκείου", "3 - Λυκείου (περιορισμένο)", "4 - Γενικό έντυπο", "5 - Τεχνικής Σχολής", "6 - Γενικό (ίδια ΟΜΠ επιτρέπεται)", "7 - Γενικό (ίδια ΟΜΠ επιτρέπεται)", "8 - Προσαρμοσμένο 1", "9 - Προσαρμοσμένο 2", "10 - Προσαρμοσμένο 3"})
        Me.cbCardToPrint.Location = New System.Drawing.Point(580, 15)
        Me.cbCardToPrint.Name = "cbCardToPrint"
        Me.cbCardToPrint.Size = New System.Drawing.Size(300, 24)
        Me.cbCardToPrint.TabIndex = 1
        Me.cbCardToPrint.Tag = "CardToPrint"
        '
        'chkPrintNewCard
        '
        Me.chkPrintNewCard.AutoSize = True
        Me.chkPrintNewCard.Location = New System.Drawing.Point(15, 45)
        Me.chkPrintNewCard.Name = "chkPrintNewCard"
        Me.chkPrintNewCard.TabIndex = 2
        Me.chkPrintNewCard.Tag = "PrintNewCard"
        Me.chkPrintNewCard.Text = "Εκτύπωση του νέου (περιορισμένου) εντύπου εγγραφής"
        Me.chkPrintNewCard.UseVisualStyleBackColor = True
        '
        'chkPrintCustomFieldsWithOldCard
        '
        Me.chkPrintCustomFieldsWithOldCard.AutoSize = True
        Me.chkPrintCustomFieldsWithOldCard.Location = New System.Drawing.Point(15, 75)
        Me.chkPrintCustomFieldsWithOldCard.Name = "chkPrintCustomFieldsWithOldCard"
        Me.chkPrintCustomFieldsWithOldCard.TabIndex = 3
        Me.chkPrintCustomFieldsWithOldCard.Tag = "PrintCustomFieldsWithOldCard"
        Me.chkPrintCustomFieldsWithOldCard.Text = "Εκτύπωση των πρόσθετων πεδίων με το παλιό έντυπο"
        Me.chkPrintCustomFieldsWithOldCard.UseVisualStyleBackColor = True
        '
        'chkPrintRegSep
        '
        Me.chkPrintRegSep.AutoSize = True
        Me.chkPrintRegSep.Location = New System.Drawing.Point(15, 105)
        Me.chkPrintRegSep.Name = "chkPrintRegSep"
        Me.chkPrintRegSep.TabIndex = 4
        Me.chkPrintRegSep.Tag = "PrintRegSep"
        Me.chkPrintRegSep.Text = "Εκτύπωση διαχωριστικής σελίδας μεταξύ των εγγραφών"
        Me.chkPrintRegSep.UseVisualStyleBackColor = True
        '
        'chkPrintAM
        '
        Me.chkPrintAM.AutoSize = True
        Me.chkPrintAM.Location = New System.Drawing.Point(15, 135)
        Me.chkPrintAM.Name = "chkPrintAM"
        Me.chkPrintAM.TabIndex = 5
        Me.chkPrintAM.Tag = "PrintAM"
        Me.chkPrintAM.Text = "Εκτύπωση του Αριθμού Μητρώου (ΑΜ) στο έντυπο"
        Me.chkPrintAM.UseVisualStyleBackColor = True
        '
        'chkShowAMOnTitle
        '
        Me.chkShowAMOnTitle.AutoSize = True
        Me.chkShowAMOnTitle.Location = New System.Drawing.Point(15, 165)
        Me.chkShowAMOnTitle.Name = "chkShowAMOnTitle"
        Me.chkShowAMOnTitle.TabIndex = 6
        Me.chkShowAMOnTitle.Tag = "ShowAMOnTitle"
        Me.chkShowAMOnTitle.Text = "Εμφάνιση του ΑΜ στον τίτλο του εντύπου"
        Me.chkShowAMOnTitle.UseVisualStyleBackColor = True
        '
        'chkOMP
        '
        Me.chkOMP.AutoSize = True
        Me.chkOMP.Location = New System.Drawing.Point(15, 195)
        Me.chkOMP.Name = "chkOMP"
        Me.chkOMP.TabIndex = 7
        Me.chkOMP.Tag = "OMP"
        Me.chkOMP.Text = "Χρήση του όρου «Ειδικότητα» αντί «ΟΜΠ/Κατεύθυνση»"
        Me.chkOMP.UseVisualStyleBackColor = True
        '
        'chkPrintOMPWithClass
        '
        Me.chkPrintOMPWithClass.AutoSize = True
        Me.chkPrintOMPWithClass.Location = New System.Drawing.Point(15, 225)
        Me.chkPrintOMPWithClass.Name = "chkPrintOMPWithClass"
        Me.chkPrintOMPWithClass.TabIndex = 8
        Me.chkPrintOMPWithClass.Tag = "PrintOMPWithClass"
        Me.chkPrintOMPWithClass.Text = "Εκτύπωση της ΟΜΠ μαζί με το τμήμα"
        Me.chkPrintOMPWithClass.UseVisualStyleBackColor = True
        '
        'chkParentReceipt
        '
        Me.chkParentReceipt.AutoSize = True
        Me.chkParentReceipt.Location = New System.Drawing.Point(15, 255)
        Me.chkParentReceipt.Name = "chkParentReceipt"
        Me.chkParentReceipt.TabIndex = 9
        Me.chkParentReceipt.Tag = "ParentReceipt"
        Me.chkParentReceipt.Text = "Εκτύπωση γραμμών παραλαβής από τους γονείς"
        Me.chkParentReceipt.UseVisualStyleBackColor = True
        '
        'TabPage8
        '
        Me.TabPage8.AutoScroll = True
        Me.TabPage8.Controls.Add(Me.chkParentReceipt)
        Me.TabPage8.Controls.Add(Me.chkPrintOMPWithClass)
        Me.TabPage8.Controls.Add(Me.chkOMP)
        Me.TabPage8.Controls.Add(Me.chkShowAMOnTitle)
        Me.TabPage8.Controls.Add(Me.chkPrintAM)
        Me.TabPage8.Controls.Add(Me.chkPrintRegSep)
        Me.TabPage8.Controls.Add(Me.chkPrintCustomFieldsWithOldCard)
        Me.TabPage8.Controls.Add(Me.chkPrintNewCard)
        Me.TabPage8.Controls.Add(Me.cbCardToPrint)
        Me.TabPage8.Controls.Add(Me.lblCardToPrint)
        Me.TabPage8.Location = New System.Drawing.Point(4, 25)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage8.Size = New System.Drawing.Size(912, 451)
        Me.TabPage8.TabIndex = 7
        Me.TabPage8.Text = "Εγγραφές"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'chkOff_KA_NN
        '
        Me.chkOff_KA_NN.AutoSize = True
        Me.chkOff_KA_NN.Location = New System.Drawing.Point(15, 15)
        Me.chkOff_KA_NN.Name = "chkOff_KA_NN"
        Me.chkOff_KA_NN.TabIndex = 0
        Me.chkOff_KA_NN.Tag = "Off_KA_NN"
        Me.chkOff_KA_NN.Text = "Δεν απαιτείται επιβεβαίωση από τον καθηγητή που κατήγγειλε"
        Me.chkOff_KA_NN.UseVisualStyleBackColor = True
        '
        'chkOff_YT_NN
        '
        Me.chkOff_YT_NN.AutoSize = True
        Me.chkOff_YT_NN.Location = New System.Drawing.Point(15, 45)
        Me.chkOff_YT_NN.Name = "chkOff_YT_NN"
        Me.chkOff_YT_NN.TabIndex = 1
        Me.chkOff_YT_NN.Tag = "Off_YT_NN"
        Me.chkOff_YT_NN.Text = "Δεν απαιτείται επιβεβαίωση από τον Υπεύθυνο Καθηγητή Τμήματος"
        Me.chkOff_YT_NN.UseVisualStyleBackColor = True
        '
        'chkOff_YSEA_NN
        '
        Me.chkOff_YSEA_NN.AutoSize = True
        Me.chkOff_YSEA_NN.Location = New System.Drawing.Point(15, 75)
        Me.chkOff_YSEA_NN.Name = "chkOff_YSEA_NN"
        Me.chkOff_YSEA_NN.TabIndex = 2
        Me.chkOff_YSEA_NN.Tag = "Off_YSEA_NN"
        Me.chkOff_YSEA_NN.Text = "Δεν απαιτείται επιβεβαίωση από τον Σ.Ε.Α."
        Me.chkOff_YSEA_NN.UseVisualStyleBackColor = True
        '
        'chkOff_YBD_NN
        '
        Me.chkOff_YBD_NN.AutoSize = True
        Me.chkOff_YBD_NN.Location = New System.Drawing.Point(15, 105)
        Me.chkOff_YBD_NN.Name = "chkOff_YBD_NN"
        Me.chkOff_YBD_NN.TabIndex = 3
        Me.chkOff_YBD_NN.Tag = "Off_YBD_NN"
        Me.chkOff_YBD_NN.Text = "Δεν απαιτείται επιβεβαίωση από τον Υπεύθυνο Β.Δ. Τμήματος"
        Me.chkOff_YBD_NN.UseVisualStyleBackColor = True
        '
        'chkOffenceDisablePMByKataggellonBD
        '
        Me.chkOffenceDisablePMByKataggellonBD.AutoSize = True
        Me.chkOffenceDisablePMByKataggellonBD.Location = New System.Drawing.Point(15, 135)
        Me.chkOffenceDisablePMByKataggellonBD.Name = "chkOffenceDisablePMByKataggellonBD"
        Me.chkOffenceDisablePMByKataggellonBD.TabIndex = 4
        Me.chkOffenceDisablePMByKataggellonBD.Tag = "OffenceDisablePMByKataggellonBD"
        Me.chkOffenceDisablePMByKataggellonBD.Text = "Ο Β.Δ. που έκανε την καταγγελία δεν μπορεί να επιβάλει ποινή"
        Me.chkOffenceDisablePMByKataggellonBD.UseVisualStyleBackColor = True
        '
        'chkPrintOffenceFullDay
        '
        Me.chkPrintOffenceFullDay.AutoSize = True
        Me.chkPrintOffenceFullDay.Location = New System.Drawing.Point(15, 165)
        Me.chkPrintOffenceFullDay.Name = "chkPrintOffenceFullDay"
        Me.chkPrintOffenceFullDay.TabIndex = 5
        Me.chkPrintOffenceFullDay.Tag = "PrintOffenceFullDay"
        Me.chkPrintOffenceFullDay.Text = "Εκτύπωση ολοήμερης παραμονής στο σπίτι σε κάθε περίπτωση"
        Me.chkPrintOffenceFullDay.UseVisualStyleBackColor = True
        '
        'chkPrintDirectorSign
        '
        Me.chkPrintDirectorSign.AutoSize = True
        Me.chkPrintDirectorSign.Location = New System.Drawing.Point(15, 195)
        Me.chkPrintDirectorSign.Name = "chkPrintDirectorSign"
        Me.chkPrintDirectorSign.TabIndex = 6
        Me.chkPrintDirectorSign.Tag = "PrintDirectorSign"
        Me.chkPrintDirectorSign.Text = "Εκτύπωση υπογραφής Διευθυντή"
        Me.chkPrintDirectorSign.UseVisualStyleBackColor = True
        '
        'TabPage9
        '
        Me.TabPage9.AutoScroll = True
        Me.TabPage9.Controls.Add(Me.chkPrintDirectorSign)
        Me.TabPage9.Controls.Add(Me.chkPrintOffenceFullDay)
        Me.TabPage9.Controls.Add(Me.chkOffenceDisablePMByKataggellonBD)
        Me.TabPage9.Controls.Add(Me.chkOff_YBD_NN)
        Me.TabPage9.Controls.Add(Me.chkOff_YSEA_NN)
        Me.TabPage9.Controls.Add(Me.chkOff_YT_NN)
        Me.TabPage9.Controls.Add(Me.chkOff_KA_NN)
        Me.TabPage9.Location = New System.Drawing.Point(4, 25)
        Me.TabPage9.Name = "TabPage9"
        Me.TabPage9.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage9.Size = New System.Drawing.Size(912, 451)
        Me.TabPage9.TabIndex = 8
        Me.TabPage9.Text = "Παραπτώματα"
        Me.TabPage9.UseVisualStyleBackColor = True
        '
        'lblPO_GradeChoices_Key
        '
        Me.lblPO_GradeChoices_Key.AutoSize = True
        Me.lblPO_GradeChoices_Key.Location = New System.Drawing.Point(15, 18)
        Me.lblPO_GradeChoices_Key.Name = "lblPO_GradeChoices_Key"
        Me.lblPO_GradeChoices_Key.TabIndex = 0
        Me.lblPO_GradeChoices_Key.Text = "Κλίμακα επίδοσης:"
        '
        'cbPO_GradeChoices_Key
        '
        Me.cbPO_GradeChoices_Key.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPO_GradeChoices_Key.FormattingEnabled = True
        Me.cbPO_GradeChoices_Key.Location = New System.Drawing.Point(580, 15)
        Me.cbPO_GradeChoices_Key.Name = "cbPO_GradeChoices_Key"
        Me.cbPO_GradeChoices_Key.Size = New System.Drawing.Size(300, 24)
        Me.cbPO_GradeChoices_Key.TabIndex = 1
        Me.cbPO_GradeChoices_Key.Tag = "PO_GradeChoices_Key"
        '
        'chkDoNotPrintLegend
        '
        Me.chkDoNotPrintLegend.AutoSize = True
        Me.chkDoNotPrintLegend.Location = New System.Drawing.Point(15, 45)
        Me.chkDoNotPrintLegend.Name = "chkDoNotPrintLegend"
        Me.chkDoNotPrintLegend.TabIndex = 2
        Me.chkDoNotPrintLegend.Tag = "DoNotPrintLegend"
        Me.chkDoNotPrintLegend.Text = "Να μην τυπώνεται το υπόμνημα"
        Me.chkDoNotPrintLegend.UseVisualStyleBackColor = True
        '
        'chkDoNotShowPrintButtonForPO
        '
        Me.chkDoNotShowPrintButtonForPO.AutoSize = True
        Me.chkDoNotShowPrintButtonForPO.Location = New System.Drawing.Point(15, 75)
        Me.chkDoNotShowPrintButtonForPO.Name = "chkDoNotShowPrintButtonForPO"
        Me.chkDoNotShowPrintButtonForPO.TabIndex = 3
        Me.chkDoNotShowPrintButtonForPO.Tag = "DoNotShowPrintButtonForPO"
        Me.chkDoNotShowPrintButtonForPO.Text = "Να μην εμφανίζεται το κουμπί εκτύπωσης"
        Me.chkDoNotShowPrintButtonForPO.UseVisualStyleBackColor = True
        '
        'TabPage10
        '
        Me.TabPage10.AutoScroll = True
        Me.TabPage10.Controls.Add(Me.chkDoNotShowPrintButtonForPO)
        Me.TabPage10.Controls.Add(Me.chkDoNotPrintLegend)
        Me.TabPage10.Controls.Add(Me.cbPO_GradeChoices_Key)
        Me.TabPage10.Controls.Add(Me.lblPO_GradeChoices_Key)
        Me.TabPage10.Location = New System.Drawing.Point(4, 25)
        Me.TabPage10.Name = "TabPage10"
        Me.TabPage10.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage10.Size = New System.Drawing.Size(912, 451)
        Me.TabPage10.TabIndex = 9
        Me.TabPage10.Text = "Παιδαγωγικές Ομάδες"
        Me.TabPage10.UseVisualStyleBackColor = True
        '
        'chkAutoSMS_Absence1
        '
        Me.chkAutoSMS_Absence1.AutoSize = True
        Me.chkAutoSMS_Absence1.Location = New System.Drawing.Point(15, 15)
        Me.chkAutoSMS_Absence1.Name = "chkAutoSMS_Absence1"
        Me.chkAutoSMS_Absence1.TabIndex = 0
        Me.chkAutoSMS_Absence1.Tag = "AutoSMS_Absence1"
        Me.chkAutoSMS_Absence1.Text = "Αυτόματη αποστολή SMS για απουσία πρώτης περιόδου"
        Me.chkAutoSMS_Absence1.UseVisualStyleBackColor = True
        '
        'lblAutoSMS_Absence1_time
        '
        Me.lblAutoSMS_Absence1_time.AutoSize = True
        Me.lblAutoSMS_Absence1_time.Location = New System.Drawing.Point(45, 48)
        Me.lblAutoSMS_Absence1_time.Name = "lblAutoSMS_Absence1_time"
        Me.lblAutoSMS_Absence1_time.TabIndex = 1
        Me.lblAutoSMS_Absence1_time.Text = "Ώρα αποστολής:"
        '
        'dtpAutoSMS_Absence1_time
        '
        Me.dtpAutoSMS_Absence1_time.CustomFormat = "HH:mm"
        Me.dtpAutoSMS_Absence1_time.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpAutoSMS_Absence1_time.Location = New System.Drawing.Point(580, 45)
        Me.dtpAutoSMS_Absence1_time.Name = "dtpAutoSMS_Absence1_time"
        Me.dtpAutoSMS_Absence1_time.ShowUpDown = True
        Me.dtpAutoSMS_Absence1_time.Size = New System.Drawing.Size(90, 23)
        Me.dtpAutoSMS_Absence1_time.TabIndex = 2
        Me.dtpAutoSMS_Absence1_time.Tag = "AutoSMS_Absence1_time"
        '
        'chkAutoSMS_Delay1
        '
        Me.chkAutoSMS_Delay1.AutoSize = True
        Me.chkAutoSMS_Delay1.Location = New System.Drawing.Point(15, 75)
        Me.chkAutoSMS_Delay1.Name = "chkAutoSMS_Delay1"
        Me.chkAutoSMS_Delay1.TabIndex = 3
        Me.chkAutoSMS_Delay1.Tag = "AutoSMS_Delay1"
        Me.chkAutoSMS_Delay1.Text = "Αυτόματη αποστολή SMS για καθυστέρηση πρώτης περιόδου"
        Me.chkAutoSMS_Delay1.UseVisualStyleBackColor = True
        '
        'lblAutoSMS_Delay1_time
        '
        Me.lblAutoSMS_Delay1_time.AutoSize = True
        Me.lblAutoSMS_Delay1_time.Location = New System.Drawing.Point(45, 108)
        Me.lblAutoSMS_Delay1_time.Name = "lblAutoSMS_Delay1_time"
        Me.lblAutoSMS_Delay1_time.TabIndex = 4
        Me.lblAutoSMS_Delay1_time.Text = "Ώρα αποστολής:"
        '
        'dtpAutoSMS_Delay1_time
        '
        Me.dtpAutoSMS_Delay1_time.CustomFormat = "HH:mm"
        Me.dtpAutoSMS_Delay1_time.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpAutoSMS_Delay1_time.Location = New System.Drawing.Point(580, 105)
        Me.dtpAutoSMS_Delay1_time.Name = "dtpAutoSMS_Delay1_time"
        Me.dtpAutoSMS_Delay1_time.ShowUpDown = True
        Me.dtpAutoSMS_Delay1_time.Size = New System.Drawing.Size(90, 23)
        Me.dtpAutoSMS_Delay1_time.TabIndex = 5
        Me.dtpAutoSMS_Delay1_time.Tag = "AutoSMS_Delay1_time"
        '
        'chkAutoSMS_AbsenceDay
        '
        Me.chkAutoSMS_AbsenceDay.AutoSize = True
        Me.chkAutoSMS_AbsenceDay.Location = New System.Drawing.Point(15, 135)
        Me.chkAutoSMS_AbsenceDay.Name = "chkAutoSMS_AbsenceDay"
        Me.chkAutoSMS_AbsenceDay.TabIndex = 6
        Me.chkAutoSMS_AbsenceDay.Tag = "AutoSMS_AbsenceDay"
        Me.chkAutoSMS_AbsenceDay.Text = "Αυτόματη αποστολή SMS για απουσία όλης της μέρας"
        Me.chkAutoSMS_AbsenceDay.UseVisualStyleBackColor = True
        '
        'lblAutoSMS_AbsenceDay_time
        '
        Me.lblAutoSMS_AbsenceDay_time.AutoSize = True
        Me.lblAutoSMS_AbsenceDay_time.Location = New System.Drawing.Point(45, 168)
        Me.lblAutoSMS_AbsenceDay_time.Name = "lblAutoSMS_AbsenceDay_time"
        Me.lblAutoSMS_AbsenceDay_time.TabIndex = 7
        Me.lblAutoSMS_AbsenceDay_time.Text = "Ώρα αποστολής:"
        '
        'dtpAutoSMS_AbsenceDay_time
        '
        Me.dtpAutoSMS_AbsenceDay_time.CustomFormat = "HH:mm"
        Me.dtpAutoSMS_AbsenceDay_time.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpAutoSMS_AbsenceDay_time.Location = New System.Drawing.Point(580, 165)
        Me.dtpAutoSMS_AbsenceDay_time.Name = "dtpAutoSMS_AbsenceDay_time"
        Me.dtpAutoSMS_AbsenceDay_time.ShowUpDown = True
        Me.dtpAutoSMS_AbsenceDay_time.Size = New System.Drawing.Size(90, 23)
        Me.dtpAutoSMS_AbsenceDay_time.TabIndex = 8
        Me.dtpAutoSMS_AbsenceDay_time.Tag = "AutoSMS_AbsenceDay_time"
        '
        'TabPage11
        '
        Me.TabPage11.AutoScroll = True
        Me.TabPage11.Controls.Add(Me.dtpAutoSMS_AbsenceDay_time)
        Me.TabPage11.Controls.Add(Me.lblAutoSMS_AbsenceDay_time)
        Me.TabPage11.Controls.Add(Me.chkAutoSMS_AbsenceDay)
        Me.TabPage11.Controls.Add(Me.dtpAutoSMS_Delay1_time)
        Me.TabPage11.Controls.Add(Me.lblAutoSMS_Delay1_time)
        Me.TabPage11.Controls.Add(Me.chkAutoSMS_Delay1)
        Me.TabPage11.Controls.Add(Me.dtpAutoSMS_Absence1_time)
        Me.TabPage11.Controls.Add(Me.lblAutoSMS_Absence1_time)
        Me.TabPage11.Controls.Add(Me.chkAutoSMS_Absence1)
        Me.TabPage11.Location = New System.Drawing.Point(4, 25)
        Me.TabPage11.Name = "TabPage11"
        Me.TabPage11.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage11.Size = New System.Drawing.Size(912, 451)
        Me.TabPage11.TabIndex = 10
        Me.TabPage11.Text = "Αυτόματα SMS"
        Me.TabPage11.UseVisualStyleBackColor = True
        '
        'chkEnableAutoBackUp
        '
        Me.chkEnableAutoBackUp.AutoSize = True
        Me.chkEnableAutoBackUp.Location = New System.Drawing.Point(15, 15)
        Me.chkEnableAutoBackUp.Name = "chkEnableAutoBackUp"
        Me.chkEnableAutoBackUp.TabIndex = 0
        Me.chkEnableAutoBackUp.Tag = "EnableAutoBackUp"
        Me.chkEnableAutoBackUp.Text = "Ενεργοποίηση αυτόματου αντιγράφου ασφαλείας της βάσης δεδομένων"
        Me.chkEnableAutoBackUp.UseVisualStyleBackColor = True
        '
        'lblAutoBackUpFolder
        '
        Me.lblAutoBackUpFolder.AutoSize = True
        Me.lblAutoBackUpFolder.Location = New System.Drawing.Point(15, 48)
        Me.lblAutoBackUpFolder.Name = "lblAutoBackUpFolder"
        Me.lblAutoBackUpFolder.TabIndex = 1
        Me.lblAutoBackUpFolder.Text = "Φάκελος αντιγράφων ασφαλείας:"
        '
        'txtAutoBackUpFolder
        '
        Me.txtAutoBackUpFolder.Location = New System.Drawing.Point(580, 45)
        Me.txtAutoBackUpFolder.Name = "txtAutoBackUpFolder"
        Me.txtAutoBackUpFolder.Size = New System.Drawing.Size(230, 23)
        Me.txtAutoBackUpFolder.TabIndex = 2
        Me.txtAutoBackUpFolder.Tag = "AutoBackUpFolder"
        '
        'lblAutoBackUpUserName
        '
        Me.lblAutoBackUpUserName.AutoSize = True
        Me.lblAutoBackUpUserName.Location = New System.Drawing.Point(15, 78)
        Me.lblAutoBackUpUserName.Name = "lblAutoBackUpUserName"
        Me.lblAutoBackUpUserName.TabIndex = 3
        Me.lblAutoBackUpUserName.Text = "Όνομα χρήστη φακέλου:"
        '
        'txtAutoBackUpUserName
        '
        Me.txtAutoBackUpUserName.Location = New System.Drawing.Point(580, 75)
        Me.txtAutoBackUpUserName.Name = "txtAutoBackUpUserName"
        Me.txtAutoBackUpUserName.Size = New System.Drawing.Size(230, 23)
        Me.txtAutoBackUpUserName.TabIndex = 4
        Me.txtAutoBackUpUserName.Tag = "AutoBackUpUserName"
        '
        'lblAutoBackUpPassword
        '
        Me.lblAutoBackUpPassword.AutoSize = True
        Me.lblAutoBackUpPassword.Location = New System.Drawing.Point(15, 108)
        Me.lblAutoBackUpPassword.Name = "lblAutoBackUpPassword"
        Me.lblAutoBackUpPassword.TabIndex = 5
        Me.lblAutoBackUpPassword.Text = "Κωδικός πρόσβασης φακέλου:"
        '
        'txtAutoBackUpPassword
        '
        Me.txtAutoBackUpPassword.Location = New System.Drawing.Point(580, 105)
        Me.txtAutoBackUpPassword.Name = "txtAutoBackUpPassword"
        Me.txtAutoBackUpPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtAutoBackUpPassword.Size = New System.Drawing.Size(230, 23)
        Me.txtAutoBackUpPassword.TabIndex = 6
        Me.txtAutoBackUpPassword.Tag = "AutoBackUpPassword"
        '
        'TabPage12
        '
        Me.TabPage12.AutoScroll = True
        Me.TabPage12.Controls.Add(Me.txtAutoBackUpPassword)
        Me.TabPage12.Controls.Add(Me.lblAutoBackUpPassword)
        Me.TabPage12.Controls.Add(Me.txtAutoBackUpUserName)
        Me.TabPage12.Controls.Add(Me.lblAutoBackUpUserName)
        Me.TabPage12.Controls.Add(Me.txtAutoBackUpFolder)
        Me.TabPage12.Controls.Add(Me.lblAutoBackUpFolder)
        Me.TabPage12.Controls.Add(Me.chkEnableAutoBackUp)
        Me.TabPage12.Location = New System.Drawing.Point(4, 25)
        Me.TabPage12.Name = "TabPage12"
        Me.TabPage12.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage12.Size = New System.Drawing.Size(912, 451)
        Me.TabPage12.TabIndex = 11
        Me.TabPage12.Text = "Αντίγραφα Ασφαλείας"
        Me.TabPage12.UseVisualStyleBackColor = True
        '
        'lblMaxStPerRoom_Exams
        '
        Me.lblMaxStPerRoom_Exams.AutoSize = True
        Me.lblMaxStPerRoom_Exams.Location = New System.Drawing.Point(15, 18)
        Me.lblMaxStPerRoom_Exams.Name = "lblMaxStPerRoom_Exams"
        Me.lblMaxStPerRoom_Exams.TabIndex = 0
        Me.lblMaxStPerRoom_Exams.Text = "Μέγιστος αριθμός μαθητών ανά αίθουσα:"
        '
        'nudMaxStPerRoom_Exams
        '
        Me.nudMaxStPerRoom_Exams.Location = New System.Drawing.Point(580, 15)
        Me.nudMaxStPerRoom_Exams.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.nudMaxStPerRoom_Exams.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMaxStPerRoom_Exams.Name = "nudMaxStPerRoom_Exams"
        Me.nudMaxStPerRoom_Exams.Size = New System.Drawing.Size(90, 23)
        Me.nudMaxStPerRoom_Exams.TabIndex = 1
        Me.nudMaxStPerRoom_Exams.Tag = "MaxStPerRoom_Exams"
        '
        'lblExamsStudentSortMode
        '
        Me.lblExamsStudentSortMode.AutoSize = True
        Me.lblExamsStudentSortMode.Location = New System.Drawing.Point(15, 48)
        Me.lblExamsStudentSortMode.Name = "lblExamsStudentSortMode"
        Me.lblExamsStudentSortMode.TabIndex = 2
        Me.lblExamsStudentSortMode.Text = "Ταξινόμηση μαθητών στις αίθουσες:"
        '
        'cbExamsStudentSortMode
        '
        Me.cbExamsStudentSortMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbExamsStudentSortMode.FormattingEnabled = True
        Me.cbExamsStudentSortMode.Items.AddRange(New Object() {"0 - Χωρίς ταξινόμηση", "1 - Μάθημα, Επώνυμο, Όνομα, Τμήμα, ΑΜ", "2 - Μάθημα, ΑΜ"})
        Me.cbExamsStudentSortMode.Location = New System.Drawing.Point(580, 45)
        Me.cbExamsStudentSortMode.Name = "cbExamsStudentSortMode"
        Me.cbExamsStudentSortMode.Size = New System.Drawing.Size(300, 24)
        Me.cbExamsStudentSortMode.TabIndex = 3
        Me.cbExamsStudentSortMode.Tag = "ExamsStudentSortMode"
        '
        'lblNoOfPapersForSup
        '
        Me.lblNoOfPapersForSup.AutoSize = True
        Me.lblNoOfPapersForSup.Location = New System.Drawing.Point(15, 78)
        Me.lblNoOfPapersForSup.Name = "lblNoOfPapersForSup"
        Me.lblNoOfPapersForSup.TabIndex = 4
        Me.lblNoOfPapersForSup.Text = "Μέγιστος αριθμός γραπτών ανά επιτηρητή:"
        '
        'nudNoOfPapersForSup
        '
        Me.nudNoOfPapersForSup.Location = New System.Drawing.Point(580, 75)
        Me.nudNoOfPapersForSup.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.nudNoOfPapersForSup.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudNoOfPapersForSup.Name = "nudNoOfPapersForSup"
        Me.nudNoOfPapersForSup.Size = New System.Drawing.Size(90, 23)
        Me.nudNoOfPapersForSup.TabIndex = 5
        Me.nudNoOfPapersForSup.Tag = "NoOfPapersForSup"
        '
        'TabPage14
        '
        Me.TabPage14.AutoScroll = True
        Me.TabPage14.Controls.Add(Me.nudNoOfPapersForSup)
        Me.TabPage14.Controls.Add(Me.lblNoOfPapersForSup)
        Me.TabPage14.Controls.Add(Me.cbExamsStudentSortMode)
        Me.TabPage14.Controls.Add(Me.lblExamsStudentSortMode)
        Me.TabPage14.Controls.Add(Me.nudMaxStPerRoom_Exams)
        Me.TabPage14.Controls.Add(Me.lblMaxStPerRoom_Exams)
        Me.TabPage14.Location = New System.Drawing.Point(4, 25)
        Me.TabPage14.Name = "TabPage14"
        Me.TabPage14.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage14.Size = New System.Drawing.Size(912, 451)
        Me.TabPage14.TabIndex = 12
        Me.TabPage14.Text = "Εξετάσεις"
        Me.TabPage14.UseVisualStyleBackColor = True
        '
        'chkclubs_doNOTprintAM
        '
        Me.chkclubs_doNOTprintAM.AutoSize = True
        Me.chkclubs_doNOTprintAM.Location = New System.Drawing.Point(15, 15)
        Me.chkclubs_doNOTprintAM.Name = "chkclubs_doNOTprintAM"
        Me.chkclubs_doNOTprintAM.TabIndex = 0
        Me.chkclubs_doNOTprintAM.Tag = "clubs_doNOTprintAM"
        Me.chkclubs_doNOTprintAM.Text = "Να μην τυπώνεται ο Αριθμός Μητρώου (ΑΜ) στις εκτυπώσεις ομίλων"
        Me.chkclubs_doNOTprintAM.UseVisualStyleBackColor = True
        '
        'TabPage19
        '
        Me.TabPage19.AutoScroll = True
        Me.TabPage19.Controls.Add(Me.chkclubs_doNOTprintAM)
        Me.TabPage19.Location = New System.Drawing.Point(4, 25)
        Me.TabPage19.Name = "TabPage19"
        Me.TabPage19.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage19.Size = New System.Drawing.Size(912, 451)
        Me.TabPage19.TabIndex = 13
        Me.TabPage19.Text = "Όμιλοι"
        Me.TabPage19.UseVisualStyleBackColor = True
        '
        'chkAllowManageOfCovidTests
        '
        Me.chkAllowManageOfCovidTests.AutoSize = True
        Me.chkAllowManageOfCovidTests.Location = New System.Drawing.Point(15, 15)
        Me.chkAllowManageOfCovidTests.Name = "chkAllowManageOfCovidTests"
        Me.chkAllowManageOfCovidTests.TabIndex = 0
        Me.chkAllowManageOfCovidTests.Tag = "AllowManageOfCovidTests"
        Me.chkAllowManageOfCovidTests.Text = "Ενεργοποίηση της διαχείρισης COVID-19 (Safe Pass)"
        Me.chkAllowManageOfCovidTests.UseVisualStyleBackColor = True
        '
        'lblDateRangeForCovidTest
        '
        Me.lblDateRangeForCovidTest.AutoSize = True
        Me.lblDateRangeForCovidTest.Location = New System.Drawing.Point(15, 48)
        Me.lblDateRangeForCovidTest.Name = "lblDateRangeForCovidTest"
        Me.lblDateRangeForCovidTest.TabIndex = 1
        Me.lblDateRangeForCovidTest.Text = "Επιλογές ημερομηνιών στο μενού (μέρες):"
        '
        'nudDateRangeForCovidTest
        '
        Me.nudDateRangeForCovidTest.Location = New System.Drawing.Point(580, 45)
        Me.nudDateRangeForCovidTest.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.nudDateRangeForCovidTest.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudDateRangeForCovidTest.Name = "nudDateRangeForCovidTest"
        Me.nudDateRangeForCovidTest.Size = New System.Drawing.Size(90, 23)
        Me.nudDateRangeForCovidTest.TabIndex = 2
        Me.nudDateRangeForCovidTest.Tag = "DateRangeForCovidTest"
        '
        'lblDurationOfRapidTest
        '
        Me.lblDurationOfRapidTest.AutoSize = True
        Me.lblDurationOfRapidTest.Location = New System.Drawing.Point(15, 78)
        Me.lblDurationOfRapidTest.Name = "lblDurationOfRapidTest"
        Me.lblDurationOfRapidTest.TabIndex = 3
        Me.lblDurationOfRapidTest.Text = "Διάρκεια ισχύος αρνητικού Rapid Test (μέρες):"
        '
        'nudDurationOfRapidTest
        '
        Me.nudDurationOfRapidTest.Location = New System.Drawing.Point(580, 75)
        Me.nudDurationOfRapidTest.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.nudDurationOfRapidTest.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudDurationOfRapidTest.Name = "nudDurationOfRapidTest"
        Me.nudDurationOfRapidTest.Size = New System.Drawing.Size(90, 23)
        Me.nudDurationOfRapidTest.TabIndex = 4
        Me.nudDurationOfRapidTest.Tag = "DurationOfRapidTest"
        '
        'lblDurationOfVaccination
        '
        Me.lblDurationOfVaccination.AutoSize = True
        Me.lblDurationOfVaccination.Location = New System.Drawing.Point(15, 108)
        Me.lblDurationOfVaccination.Name = "lblDurationOfVaccination"
        Me.lblDurationOfVaccination.TabIndex = 5
        Me.lblDurationOfVaccination.Text = "Διάρκεια ισχύος εμβολιασμού (μέρες):"
        '
        'nudDurationOfVaccination
        '
        Me.nudDurationOfVaccination.Location = New System.Drawing.Point(580, 105)
        Me.nudDurationOfVaccination.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.nudDurationOfVaccination.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudDurationOfVaccination.Name = "nudDurationOfVaccination"
        Me.nudDurationOfVaccination.Size = New System.Drawing.Size(90, 23)
        Me.nudDurationOfVaccination.TabIndex = 6
        Me.nudDurationOfVaccination.Tag = "DurationOfVaccination"
        '
        'lblDurationOfIllness
        '
        Me.lblDurationOfIllness.AutoSize = True
        Me.lblDurationOfIllness.Location = New System.Drawing.Point(15, 138)
        Me.lblDurationOfIllness.Name = "lblDurationOfIllness"
        Me.lblDurationOfIllness.TabIndex = 7
        Me.lblDurationOfIllness.Text = "Διάρκεια ισχύος νόσησης (μέρες):"
        '
        'nudDurationOfIllness
        '
        Me.nudDurationOfIllness.Location = New System.Drawing.Point(580, 135)
        Me.nudDurationOfIllness.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.nudDurationOfIllness.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudDurationOfIllness.Name = "nudDurationOfIllness"
        Me.nudDurationOfIllness.Size = New System.Drawing.Size(90, 23)
        Me.nudDurationOfIllness.TabIndex = 8
        Me.nudDurationOfIllness.Tag = "DurationOfIllness"
        '
        'cmdUpdateCovidDates
        '
        Me.cmdUpdateCovidDates.Location = New System.Drawing.Point(15, 175)
        Me.cmdUpdateCovidDates.Name = "cmdUpdateCovidDates"
        Me.cmdUpdateCovidDates.Size = New System.Drawing.Size(575, 32)
        Me.cmdUpdateCovidDates.TabIndex = 9
        Me.cmdUpdateCovidDates.Text = "Ενημέρωση των ημερομηνιών ισχύος Safe Pass με βάση τις διάρκειες"
        Me.cmdUpdateCovidDates.UseVisualStyleBackColor = True
        '
        'TabPage21
        '
        Me.TabPage21.AutoScroll = True
        Me.TabPage21.Controls.Add(Me.cmdUpdateCovidDates)
        Me.TabPage21.Controls.Add(Me.nudDurationOfIllness)
        Me.TabPage21.Controls.Add(Me.lblDurationOfIllness)
        Me.TabPage21.Controls.Add(Me.nudDurationOfVaccination)
        Me.TabPage21.Controls.Add(Me.lblDurationOfVaccination)
        Me.TabPage21.Controls.Add(Me.nudDurationOfRapidTest)
        Me.TabPage21.Controls.Add(Me.lblDurationOfRapidTest)
        Me.TabPage21.Controls.Add(Me.nudDateRangeForCovidTest)
        Me.TabPage21.Controls.Add(Me.lblDateRangeForCovidTest)
        Me.TabPage21.Controls.Add(Me.chkAllowManageOfCovidTests)
        Me.TabPage21.Location = New System.Drawing.Point(4, 25)
        Me.TabPage21.Name = "TabPage21"
        Me.TabPage21.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage21.Size = New System.Drawing.Size(912, 451)
        Me.TabPage21.TabIndex = 14
        Me.TabPage21.Text = "COVID-19"
        Me.TabPage21.UseVisualStyleBackColor = True
        '
        'lblSyndetiki
        '
        Me.lblSyndetiki.AutoSize = True
        Me.lblSyndetiki.Location = New System.Drawing.Point(15, 18)
        Me.lblSyndetiki.Name = "lblSyndetiki"
        Me.lblSyndetiki.TabIndex = 0
        Me.lblSyndetiki.Text = "Συνδετικός/ή Λειτουργός:"
        '
        'txtSyndetiki
        '
        Me.txtSyndetiki.Location = New System.Drawing.Point(580, 15)
        Me.txtSyndetiki.Name = "txtSyndetiki"
        Me.txtSyndetiki.Size = New System.Drawing.Size(230, 23)
        Me.txtSyndetiki.TabIndex = 1
        Me.txtSyndetiki.Tag = "Syndetiki"
        '
        'chkAllowUsersToViewSpecialNeeds
        '
        Me.chkAllowUsersToViewSpecialNeeds.AutoSize = True
        Me.chkAllowUsersToViewSpecialNeeds.Location = New System.Drawing.Point(15, 45)
        Me.chkAllowUsersToViewSpecialNeeds.Name = "chkAllowUsersToViewSpecialNeeds"
        Me.chkAllowUsersToViewSpecialNeeds.TabIndex = 2
        Me.chkAllowUsersToViewSpecialNeeds.Tag = "AllowUsersToViewSpecialNeeds"
        Me.chkAllowUsersToViewSpecialNeeds.Text = "Όλοι οι χρήστες βλέπουν το κουμπί «Ειδική Αγωγή» στην αρχική οθόνη"
        Me.chkAllowUsersToViewSpecialNeeds.UseVisualStyleBackColor = True
        '
        'TabPage23
        '
        Me.TabPage23.AutoScroll = True
        Me.TabPage23.Controls.Add(Me.chkAllowUsersToViewSpecialNeeds)
        Me.TabPage23.Controls.Add(Me.txtSyndetiki)
        Me.TabPage23.Controls.Add(Me.lblSyndetiki)
        Me.TabPage23.Location = New System.Drawing.Point(4, 25)
        Me.TabPage23.Name = "TabPage23"
        Me.TabPage23.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage23.Size = New System.Drawing.Size(912, 451)
        Me.TabPage23.TabIndex = 15
        Me.TabPage23.Text = "Ειδική Αγωγή"
        Me.TabPage23.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Location = New System.Drawing.Point(802, 502)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(130, 34)
        Me.cmdSave.TabIndex = 1
        Me.cmdSave.Text = "Αποθήκευση"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdExit
        '
        Me.cmdExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdExit.Location = New System.Drawing.Point(12, 502)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(130, 34)
        Me.cmdExit.TabIndex = 2
        Me.cmdExit.Text = "Έξοδος"
        Me.cmdExit.UseVisualStyleBackColor = True
        '
        'FrmGeneralSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdExit
        Me.ClientSize = New System.Drawing.Size(944, 548)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmGeneralSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Γενικές Ρυθμίσεις"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage7.PerformLayout()
        Me.TabPage8.ResumeLayout(False)
        Me.TabPage8.PerformLayout()
        Me.TabPage9.ResumeLayout(False)
        Me.TabPage9.PerformLayout()
        Me.TabPage10.ResumeLayout(False)
        Me.TabPage10.PerformLayout()
        Me.TabPage11.ResumeLayout(False)
        Me.TabPage11.PerformLayout()
        Me.TabPage12.ResumeLayout(False)
        Me.TabPage12.PerformLayout()
        Me.TabPage14.ResumeLayout(False)
        Me.TabPage14.PerformLayout()
        Me.TabPage19.ResumeLayout(False)
        Me.TabPage19.PerformLayout()
        Me.TabPage21.ResumeLayout(False)
        Me.TabPage21.PerformLayout()
        Me.TabPage23.ResumeLayout(False)
        Me.TabPage23.PerformLayout()
        CType(Me.nudTimeOut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudAM_Length, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDays2Lock, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTmhmaIncrease, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDelayCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDelayMinutes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDelayTotal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDelay2Count, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudNoOfContiniousTestsDays, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudNoOfContiniousTestsDiora, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudNoOfTestsPerWeek, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudtstRetDateChangeAllow, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMaxStPerRoom_Exams, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudNoOfPapersForSup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDateRangeForCovidTest, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDurationOfRapidTest, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDurationOfVaccination, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDurationOfIllness, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents lblTimeOut As System.Windows.Forms.Label
    Friend WithEvents nudTimeOut As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblAM_Length As System.Windows.Forms.Label
    Friend WithEvents nudAM_Length As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkSEW As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableFaultReport As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableStudentShortLeave As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowMessageForNoAbsence As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowMessageForNoTaughtMaterial As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllowSeaToViewAllClasses As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllowMoreThanOneClassPerYT As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents lblDays2Lock As System.Windows.Forms.Label
    Friend WithEvents nudDays2Lock As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkExcusePermit As System.Windows.Forms.CheckBox
    Friend WithEvents chkUniform As System.Windows.Forms.CheckBox
    Friend WithEvents chkDisturb As System.Windows.Forms.CheckBox
    Friend WithEvents chkGoneToActivity As System.Windows.Forms.CheckBox
    Friend WithEvents chkdisableautoabsence As System.Windows.Forms.CheckBox
    Friend WithEvents lblTmhmaIncrease As System.Windows.Forms.Label
    Friend WithEvents nudTmhmaIncrease As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkYTSendSMS As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrintDailyAbsence_DoNotDisplayKanenas_Default As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents lblDelayType As System.Windows.Forms.Label
    Friend WithEvents cbDelayType As System.Windows.Forms.ComboBox
    Friend WithEvents lblDelayCount As System.Windows.Forms.Label
    Friend WithEvents nudDelayCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkDelayManagement As System.Windows.Forms.CheckBox
    Friend WithEvents chkAbsence_DelayDoNotWarnAtLoad As System.Windows.Forms.CheckBox
    Friend WithEvents lblDelayMinutes As System.Windows.Forms.Label
    Friend WithEvents nudDelayMinutes As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblDelayTotal As System.Windows.Forms.Label
    Friend WithEvents nudDelayTotal As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblDelay2Count As System.Windows.Forms.Label
    Friend WithEvents nudDelay2Count As System.Windows.Forms.NumericUpDown
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents chkExcusePermit_ShowTeacherSign As System.Windows.Forms.CheckBox
    Friend WithEvents chkExcusePermit_ShowTeacherAbMess As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowBDNameInExcusePermitOut As System.Windows.Forms.CheckBox
    Friend WithEvents chkExcusePermitOutonly1Copy As System.Windows.Forms.CheckBox
    Friend WithEvents chkExcusePermitINonly1Copy As System.Windows.Forms.CheckBox
    Friend WithEvents lblExcusePermit_In_Note As System.Windows.Forms.Label
    Friend WithEvents txtExcusePermit_In_Note As System.Windows.Forms.TextBox
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents lblSub_ExoBD As System.Windows.Forms.Label
    Friend WithEvents txtSub_ExoBD As System.Windows.Forms.TextBox
    Friend WithEvents chkAutoFirstLast As System.Windows.Forms.CheckBox
    Friend WithEvents chkTransferSubs As System.Windows.Forms.CheckBox
    Friend WithEvents chkCoChangesAllowed As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents lblPeopleAllowdToEnterActivities As System.Windows.Forms.Label
    Friend WithEvents cbPeopleAllowdToEnterActivities As System.Windows.Forms.ComboBox
    Friend WithEvents chkForbitAddActivity As System.Windows.Forms.CheckBox
    Friend WithEvents chkDDKPrintDescription As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents chkMulTests As System.Windows.Forms.CheckBox
    Friend WithEvents chkNoContiniousTests As System.Windows.Forms.CheckBox
    Friend WithEvents lblNoOfContiniousTestsDays As System.Windows.Forms.Label
    Friend WithEvents nudNoOfContiniousTestsDays As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblNoOfContiniousTestsDiora As System.Windows.Forms.Label
    Friend WithEvents nudNoOfContiniousTestsDiora As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblNoOfTestsPerWeek As System.Windows.Forms.Label
    Friend WithEvents nudNoOfTestsPerWeek As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbltstRetDateChangeAllow As System.Windows.Forms.Label
    Friend WithEvents nudtstRetDateChangeAllow As System.Windows.Forms.NumericUpDown
    Friend WithEvents chktstViewAllNotReturned As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage8 As System.Windows.Forms.TabPage
    Friend WithEvents lblCardToPrint As System.Windows.Forms.Label
    Friend WithEvents cbCardToPrint As System.Windows.Forms.ComboBox
    Friend WithEvents chkPrintNewCard As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrintCustomFieldsWithOldCard As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrintRegSep As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrintAM As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowAMOnTitle As System.Windows.Forms.CheckBox
    Friend WithEvents chkOMP As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrintOMPWithClass As System.Windows.Forms.CheckBox
    Friend WithEvents chkParentReceipt As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage9 As System.Windows.Forms.TabPage
    Friend WithEvents chkOff_KA_NN As System.Windows.Forms.CheckBox
    Friend WithEvents chkOff_YT_NN As System.Windows.Forms.CheckBox
    Friend WithEvents chkOff_YSEA_NN As System.Windows.Forms.CheckBox
    Friend WithEvents chkOff_YBD_NN As System.Windows.Forms.CheckBox
    Friend WithEvents chkOffenceDisablePMByKataggellonBD As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrintOffenceFullDay As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrintDirectorSign As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage10 As System.Windows.Forms.TabPage
    Friend WithEvents lblPO_GradeChoices_Key As System.Windows.Forms.Label
    Friend WithEvents cbPO_GradeChoices_Key As System.Windows.Forms.ComboBox
    Friend WithEvents chkDoNotPrintLegend As System.Windows.Forms.CheckBox
    Friend WithEvents chkDoNotShowPrintButtonForPO As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage11 As System.Windows.Forms.TabPage
    Friend WithEvents chkAutoSMS_Absence1 As System.Windows.Forms.CheckBox
    Friend WithEvents lblAutoSMS_Absence1_time As System.Windows.Forms.Label
    Friend WithEvents dtpAutoSMS_Absence1_time As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkAutoSMS_Delay1 As System.Windows.Forms.CheckBox
    Friend WithEvents lblAutoSMS_Delay1_time As System.Windows.Forms.Label
    Friend WithEvents dtpAutoSMS_Delay1_time As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkAutoSMS_AbsenceDay As System.Windows.Forms.CheckBox
    Friend WithEvents lblAutoSMS_AbsenceDay_time As System.Windows.Forms.Label
    Friend WithEvents dtpAutoSMS_AbsenceDay_time As System.Windows.Forms.DateTimePicker
    Friend WithEvents TabPage12 As System.Windows.Forms.TabPage
    Friend WithEvents chkEnableAutoBackUp As System.Windows.Forms.CheckBox
    Friend WithEvents lblAutoBackUpFolder As System.Windows.Forms.Label
    Friend WithEvents txtAutoBackUpFolder As System.Windows.Forms.TextBox
    Friend WithEvents lblAutoBackUpUserName As System.Windows.Forms.Label
    Friend WithEvents txtAutoBackUpUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblAutoBackUpPassword As System.Windows.Forms.Label
    Friend WithEvents txtAutoBackUpPassword As System.Windows.Forms.TextBox
    Friend WithEvents TabPage14 As System.Windows.Forms.TabPage
    Friend WithEvents lblMaxStPerRoom_Exams As System.Windows.Forms.Label
    Friend WithEvents nudMaxStPerRoom_Exams As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblExamsStudentSortMode As System.Windows.Forms.Label
    Friend WithEvents cbExamsStudentSortMode As System.Windows.Forms.ComboBox
    Friend WithEvents lblNoOfPapersForSup As System.Windows.Forms.Label
    Friend WithEvents nudNoOfPapersForSup As System.Windows.Forms.NumericUpDown
    Friend WithEvents TabPage19 As System.Windows.Forms.TabPage
    Friend WithEvents chkclubs_doNOTprintAM As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage21 As System.Windows.Forms.TabPage
    Friend WithEvents chkAllowManageOfCovidTests As System.Windows.Forms.CheckBox
    Friend WithEvents lblDateRangeForCovidTest As System.Windows.Forms.Label
    Friend WithEvents nudDateRangeForCovidTest As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblDurationOfRapidTest As System.Windows.Forms.Label
    Friend WithEvents nudDurationOfRapidTest As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblDurationOfVaccination As System.Windows.Forms.Label
    Friend WithEvents nudDurationOfVaccination As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblDurationOfIllness As System.Windows.Forms.Label
    Friend WithEvents nudDurationOfIllness As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmdUpdateCovidDates As System.Windows.Forms.Button
    Friend WithEvents TabPage23 As System.Windows.Forms.TabPage
    Friend WithEvents lblSyndetiki As System.Windows.Forms.Label
    Friend WithEvents txtSyndetiki As System.Windows.Forms.TextBox
    Friend WithEvents chkAllowUsersToViewSpecialNeeds As System.Windows.Forms.CheckBox
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdExit As System.Windows.Forms.Button
End Class
