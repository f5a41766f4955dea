Option Strict Off
Option Explicit On
Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.cmdLogOut = New System.Windows.Forms.Button()
		Me.cmdExit = New System.Windows.Forms.Button()
		Me.cmdSettings = New System.Windows.Forms.Button()
		Me.cmdAbsence = New System.Windows.Forms.Button()
		Me.cmdTimeTable = New System.Windows.Forms.Button()
		Me.cmdTotals = New System.Windows.Forms.Button()
		Me.cmdReports = New System.Windows.Forms.Button()
		Me.cmdYlh = New System.Windows.Forms.Button()
		Me.ofdCompletedDatabase = New System.Windows.Forms.OpenFileDialog()
		Me.cmdDeclareTest = New System.Windows.Forms.Button()
		Me.bwSaveAbsents = New System.ComponentModel.BackgroundWorker()
		Me.bwDeleteAbsents = New System.ComponentModel.BackgroundWorker()
		Me.bwCopyTableTaughtMaterial_ = New System.ComponentModel.BackgroundWorker()
		Me.bwCopyTableAbsence_ = New System.ComponentModel.BackgroundWorker()
		Me.bwCopyTableStudents_ = New System.ComponentModel.BackgroundWorker()
		Me.bwCopyTableStudentChoices_ = New System.ComponentModel.BackgroundWorker()
		Me.bwCopyTableTimeTable_ = New System.ComponentModel.BackgroundWorker()
		Me.bwCopytblDeclareTestTable_ = New System.ComponentModel.BackgroundWorker()
		Me.bwCopytblUsersTable_ = New System.ComponentModel.BackgroundWorker()
		Me.bwCopyTableSettings_ = New System.ComponentModel.BackgroundWorker()
		Me.bwCopyTableTeachers_ = New System.ComponentModel.BackgroundWorker()
		Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
		Me.cmdActivities = New System.Windows.Forms.Button()
		Me.bwCopyTableActivities_ = New System.ComponentModel.BackgroundWorker()
		Me.bwChangeBackToLocal = New System.ComponentModel.BackgroundWorker()
		Me.bwCopyTableAbsentsForAllTeachers = New System.ComponentModel.BackgroundWorker()
		Me.pbReport = New System.Windows.Forms.ProgressBar()
		Me.bwFetchFromRemoteServerToLocal = New System.ComponentModel.BackgroundWorker()
		Me.msMainMenu = New System.Windows.Forms.MenuStrip()
		Me.msMainMenu_File = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_File_LogOut = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_File_Exit = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Print = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Print_Print5x = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Print_ClassAbsence = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Print_ClassAbsence_Class = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Print_ClassAbsence_Teacher = New System.Windows.Forms.ToolStripMenuItem()
		Me.MsMainMenu_Print_TmSyndCatalog = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Print_PhotoCatalog = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Print_StudentTimeTable = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Print_TeacherTimeTable = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Print_RoomTimeTable = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Print_DailyAbsenceReport = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Search = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Search_Student = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Search_Teacher = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Search_Room = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Search_SpecialDuties = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Search_StudentTeacher = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Search_StudentContacts = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Search_TeacherContacts = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Substitutes = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Substitutes_Create = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Substitutes_View = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Substitutes_My = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Help = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Help_Facebook = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Help_UserGuide = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Help_AdminGuide = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Help_Templates = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Help_About = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Admin = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Admin_Students = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Admin_Choices = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Admin_AdminSettings = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Admin_AdminSettings_UsersAndSettings = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Admin_AdminSettings_ViewEditAbsence = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Admin_AdminSettings_OrphanEntries = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Admin_AdminSettings_BackUp = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Admin_AdminSettings_Restore = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Admin_AdminSettings_DeleteNonStudents = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Admin_AdminSettings_EditStudentSynd = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Admin_AdminSettings_ExportSynd2Excel = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Admin_AdminSettings_OrphanTmSynd = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Admin_AdminSettings_GeneralSettings = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Admin_AdminSettings_EditSyudentUsers = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Admin_AdminSettings_StudentAccessSettings = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Admin_AdminSettings_IncompleteTimeTable = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Admin_AdminSettings_BackUpToLocalServer = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Admin_AdminSettings_RestoreFromLocalServer = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Admin_ViewEditSpecialDuties = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Admin_ViewAlternateChanges = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Admin_TeachersVisits = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Admin_CustomImport = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Admin_Xronodiagramma = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_PO = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_PO_EnterData = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_PO_ViewData = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Offense = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Offense_New = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Offense_Open = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_Offense_History = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_SMS = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_SMS_Send = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_SMS_Settings = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_SMS_Settings_ProviderSettings = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_SMS_Settings_EditPhoneNumbers = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_SMS_Settings_EditGroups = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_SMS_Sent = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_YT = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_YT_ClassAbsence = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_YT_JustifyAbsence = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_YT_StudentProfile = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_YT_Delay = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_YT_OffenceAssign = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_COVID = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_COVID_ManageTests = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_COVID_CheckTests = New System.Windows.Forms.ToolStripMenuItem()
		Me.msMainMenu_COVID_KrousmataEpafes = New System.Windows.Forms.ToolStripMenuItem()
		Me.bwSendUsageStatistics = New System.ComponentModel.BackgroundWorker()
		Me.lblSchoolName = New System.Windows.Forms.Label()
		Me.bwAutoBackUp = New System.ComponentModel.BackgroundWorker()
		Me.cmdFaultReport = New System.Windows.Forms.Button()
		Me.cmdExams = New System.Windows.Forms.Button()
		Me.cmdRegistration = New System.Windows.Forms.Button()
		Me.cmdExcusePermit = New System.Windows.Forms.Button()
		Me.btnClubs = New System.Windows.Forms.Button()
		Me.BwAutoSMS = New System.ComponentModel.BackgroundWorker()
		Me.btnStudentSmallLeave = New System.Windows.Forms.Button()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.btnSpecialNeeds = New System.Windows.Forms.Button()
		Me.msMainMenu.SuspendLayout()
		Me.SuspendLayout()
		'
		'cmdLogOut
		'
		Me.cmdLogOut.Anchor = System.Windows.Forms.AnchorStyles.Top
		Me.cmdLogOut.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
		Me.cmdLogOut.Image = My.Resources.Resources.LogOut_32
		Me.cmdLogOut.Location = New System.Drawing.Point(29, 82)
		Me.cmdLogOut.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.cmdLogOut.Name = "cmdLogOut"
		Me.cmdLogOut.Size = New System.Drawing.Size(115, 89)
		Me.cmdLogOut.TabIndex = 15
		Me.cmdLogOut.Text = "Αποσύνδεση"
		Me.cmdLogOut.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.ToolTip1.SetToolTip(Me.cmdLogOut, "Αποσύνδεση")
		Me.cmdLogOut.UseVisualStyleBackColor = True
		'
		'cmdExit
		'
		Me.cmdExit.Anchor = System.Windows.Forms.AnchorStyles.Top
		Me.cmdExit.Image = My.Resources.Resources.ExitImage_48
		Me.cmdExit.Location = New System.Drawing.Point(759, 82)
		Me.cmdExit.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.cmdExit.Name = "cmdExit"
		Me.cmdExit.Size = New System.Drawing.Size(115, 89)
		Me.cmdExit.TabIndex = 4
		Me.cmdExit.Text = "Έξοδος"
		Me.cmdExit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.ToolTip1.SetToolTip(Me.cmdExit, "Έξοδος")
		Me.cmdExit.UseVisualStyleBackColor = True
		'
		'cmdSettings
		'
		Me.cmdSettings.Anchor = System.Windows.Forms.AnchorStyles.Top
		Me.cmdSettings.Image = My.Resources.Resources.SettingsImage_48
		Me.cmdSettings.Location = New System.Drawing.Point(759, 222)
		Me.cmdSettings.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.cmdSettings.Name = "cmdSettings"
		Me.cmdSettings.Size = New System.Drawing.Size(115, 91)
		Me.cmdSettings.TabIndex = 3
		Me.cmdSettings.Text = "Ρυθμίσεις"
		Me.cmdSettings.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.ToolTip1.SetToolTip(Me.cmdSettings, "Ρυθμίσεις")
		Me.cmdSettings.UseVisualStyleBackColor = True
		'
		'cmdAbsence
		'
		Me.cmdAbsence.Anchor = System.Windows.Forms.AnchorStyles.Top
		Me.cmdAbsence.Image = My.Resources.Resources.AbsenseSheet_48
		Me.cmdAbsence.Location = New System.Drawing.Point(29, 323)
		Me.cmdAbsence.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.cmdAbsence.Name = "cmdAbsence"
		Me.cmdAbsence.Size = New System.Drawing.Size(848, 98)
		Me.cmdAbsence.TabIndex = 0
		Me.cmdAbsence.Text = "Πατήστε εδώ για να καταχωρίσετε απουσία"
		Me.cmdAbsence.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.ToolTip1.SetToolTip(Me.cmdAbsence, "Απουσίες")
		Me.cmdAbsence.UseVisualStyleBackColor = True
		'
		'cmdTimeTable
		'
		Me.cmdTimeTable.Anchor = System.Windows.Forms.AnchorStyles.Top
		Me.cmdTimeTable.Image = My.Resources.Resources.calendarImage_48
		Me.cmdTimeTable.Location = New System.Drawing.Point(467, 220)
		Me.cmdTimeTable.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.cmdTimeTable.Name = "cmdTimeTable"
		Me.cmdTimeTable.Size = New System.Drawing.Size(115, 91)
		Me.cmdTimeTable.TabIndex = 1
		Me.cmdTimeTable.Text = "Ωρολόγιο Πρόγραμμα"
		Me.cmdTimeTable.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.ToolTip1.SetToolTip(Me.cmdTimeTable, "Πρόγραμμα")
		Me.cmdTimeTable.UseVisualStyleBackColor = True
		'
		'cmdTotals
		'
		Me.cmdTotals.Anchor = System.Windows.Forms.AnchorStyles.Top
		Me.cmdTotals.Location = New System.Drawing.Point(613, 221)
		Me.cmdTotals.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.cmdTotals.Name = "cmdTotals"
		Me.cmdTotals.Size = New System.Drawing.Size(115, 91)
		Me.cmdTotals.TabIndex = 6
		Me.cmdTotals.Text = "Σύνολο Απουσιών ανα Μαθητή"
		Me.cmdTotals.UseVisualStyleBackColor = True
		'
		'cmdReports
		'
		Me.cmdReports.Anchor = System.Windows.Forms.AnchorStyles.Top
		Me.cmdReports.Location = New System.Drawing.Point(151, 82)
		Me.cmdReports.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.cmdReports.Name = "cmdReports"
		Me.cmdReports.Size = New System.Drawing.Size(602, 44)
		Me.cmdReports.TabIndex = 10
		Me.cmdReports.Text = "Εβδομαδιαία ενημέρωση για μαθητές"
		Me.cmdReports.UseVisualStyleBackColor = True
		'
		'cmdYlh
		'
		Me.cmdYlh.Anchor = System.Windows.Forms.AnchorStyles.Top
		Me.cmdYlh.Location = New System.Drawing.Point(29, 222)
		Me.cmdYlh.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.cmdYlh.Name = "cmdYlh"
		Me.cmdYlh.Size = New System.Drawing.Size(115, 91)
		Me.cmdYlh.TabIndex = 11
		Me.cmdYlh.Text = "Ύλη"
		Me.cmdYlh.UseVisualStyleBackColor = True
		'
		'cmdDeclareTest
		'
		Me.cmdDeclareTest.Anchor = System.Windows.Forms.AnchorStyles.Top
		Me.cmdDeclareTest.Location = New System.Drawing.Point(175, 220)
		Me.cmdDeclareTest.Name = "cmdDeclareTest"
		Me.cmdDeclareTest.Size = New System.Drawing.Size(115, 93)
		Me.cmdDeclareTest.TabIndex = 16
		Me.cmdDeclareTest.Text = "Διαγωνίσματα"
		Me.cmdDeclareTest.UseVisualStyleBackColor = True
		'
		'cmdActivities
		'
		Me.cmdActivities.Anchor = System.Windows.Forms.AnchorStyles.Top
		Me.cmdActivities.Location = New System.Drawing.Point(151, 128)
		Me.cmdActivities.Name = "cmdActivities"
		Me.cmdActivities.Size = New System.Drawing.Size(602, 44)
		Me.cmdActivities.TabIndex = 19
		Me.cmdActivities.Text = "Δραστηριότητες"
		Me.cmdActivities.UseVisualStyleBackColor = True
		'
		'bwCopyTableAbsentsForAllTeachers
		'
		Me.bwCopyTableAbsentsForAllTeachers.WorkerReportsProgress = True
		'
		'pbReport
		'
		Me.pbReport.Anchor = System.Windows.Forms.AnchorStyles.Top
		Me.pbReport.Location = New System.Drawing.Point(153, 116)
		Me.pbReport.Name = "pbReport"
		Me.pbReport.Size = New System.Drawing.Size(599, 10)
		Me.pbReport.TabIndex = 20
		'
		'msMainMenu
		'
		Me.msMainMenu.Dock = System.Windows.Forms.DockStyle.None
		Me.msMainMenu.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
		Me.msMainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msMainMenu_File, Me.msMainMenu_Print, Me.msMainMenu_Search, Me.msMainMenu_Substitutes, Me.msMainMenu_Help, Me.msMainMenu_Admin, Me.msMainMenu_PO, Me.msMainMenu_Offense, Me.msMainMenu_SMS, Me.msMainMenu_YT, Me.msMainMenu_COVID})
		Me.msMainMenu.Location = New System.Drawing.Point(0, 0)
		Me.msMainMenu.Name = "msMainMenu"
		Me.msMainMenu.Size = New System.Drawing.Size(708, 29)
		Me.msMainMenu.TabIndex = 22
		Me.msMainMenu.Text = "MenuStrip1"
		'
		'msMainMenu_File
		'
		Me.msMainMenu_File.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msMainMenu_File_LogOut, Me.msMainMenu_File_Exit})
		Me.msMainMenu_File.Name = "msMainMenu_File"
		Me.msMainMenu_File.Size = New System.Drawing.Size(70, 25)
		Me.msMainMenu_File.Text = "&Αρχείο"
		'
		'msMainMenu_File_LogOut
		'
		Me.msMainMenu_File_LogOut.Image = My.Resources.Resources.LogOut_32
		Me.msMainMenu_File_LogOut.Name = "msMainMenu_File_LogOut"
		Me.msMainMenu_File_LogOut.Size = New System.Drawing.Size(169, 26)
		Me.msMainMenu_File_LogOut.Text = "Α&ποσύνδεση"
		'
		'msMainMenu_File_Exit
		'
		Me.msMainMenu_File_Exit.Image = My.Resources.Resources.ExitImage_48
		Me.msMainMenu_File_Exit.Name = "msMainMenu_File_Exit"
		Me.msMainMenu_File_Exit.Size = New System.Drawing.Size(169, 26)
		Me.msMainMenu_File_Exit.Text = "&Έξοδος"
		'
		'msMainMenu_Print
		'
		Me.msMainMenu_Print.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msMainMenu_Print_Print5x, Me.msMainMenu_Print_ClassAbsence, Me.MsMainMenu_Print_TmSyndCatalog, Me.msMainMenu_Print_PhotoCatalog, Me.msMainMenu_Print_StudentTimeTable, Me.msMainMenu_Print_TeacherTimeTable, Me.msMainMenu_Print_RoomTimeTable, Me.msMainMenu_Print_DailyAbsenceReport})
		Me.msMainMenu_Print.Name = "msMainMenu_Print"
		Me.msMainMenu_Print.Size = New System.Drawing.Size(96, 25)
		Me.msMainMenu_Print.Text = "&Εκτύπωση"
		'
		'msMainMenu_Print_Print5x
		'
		Me.msMainMenu_Print_Print5x.Enabled = False
		Me.msMainMenu_Print_Print5x.Image = My.Resources.Resources.Print1
		Me.msMainMenu_Print_Print5x.Name = "msMainMenu_Print_Print5x"
		Me.msMainMenu_Print_Print5x.Size = New System.Drawing.Size(354, 26)
		Me.msMainMenu_Print_Print5x.Text = "Όλων των &μαθητών με >5χ απουσιών"
		'
		'msMainMenu_Print_ClassAbsence
		'
		Me.msMainMenu_Print_ClassAbsence.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msMainMenu_Print_ClassAbsence_Class, Me.msMainMenu_Print_ClassAbsence_Teacher})
		Me.msMainMenu_Print_ClassAbsence.Enabled = False
		Me.msMainMenu_Print_ClassAbsence.Image = My.Resources.Resources.Print1
		Me.msMainMenu_Print_ClassAbsence.Name = "msMainMenu_Print_ClassAbsence"
		Me.msMainMenu_Print_ClassAbsence.Size = New System.Drawing.Size(354, 26)
		Me.msMainMenu_Print_ClassAbsence.Text = "&Απουσιολογίου"
		'
		'msMainMenu_Print_ClassAbsence_Class
		'
		Me.msMainMenu_Print_ClassAbsence_Class.Name = "msMainMenu_Print_ClassAbsence_Class"
		Me.msMainMenu_Print_ClassAbsence_Class.Size = New System.Drawing.Size(229, 26)
		Me.msMainMenu_Print_ClassAbsence_Class.Text = "Τμήματος (Γυμνάσιο)"
		'
		'msMainMenu_Print_ClassAbsence_Teacher
		'
		Me.msMainMenu_Print_ClassAbsence_Teacher.Name = "msMainMenu_Print_ClassAbsence_Teacher"
		Me.msMainMenu_Print_ClassAbsence_Teacher.Size = New System.Drawing.Size(229, 26)
		Me.msMainMenu_Print_ClassAbsence_Teacher.Text = "Καθηγητή (Λύκειο)"
		'
		'MsMainMenu_Print_TmSyndCatalog
		'
		Me.MsMainMenu_Print_TmSyndCatalog.Name = "MsMainMenu_Print_TmSyndCatalog"
		Me.MsMainMenu_Print_TmSyndCatalog.Size = New System.Drawing.Size(354, 26)
		Me.MsMainMenu_Print_TmSyndCatalog.Text = "Καταλόγου Τμήματος/Συνδιδασκαλίας"
		'
		'msMainMenu_Print_PhotoCatalog
		'
		Me.msMainMenu_Print_PhotoCatalog.Name = "msMainMenu_Print_PhotoCatalog"
		Me.msMainMenu_Print_PhotoCatalog.Size = New System.Drawing.Size(354, 26)
		Me.msMainMenu_Print_PhotoCatalog.Text = "&Φωτογραφικού Καταλόγου"
		'
		'msMainMenu_Print_StudentTimeTable
		'
		Me.msMainMenu_Print_StudentTimeTable.Name = "msMainMenu_Print_StudentTimeTable"
		Me.msMainMenu_Print_StudentTimeTable.Size = New System.Drawing.Size(354, 26)
		Me.msMainMenu_Print_StudentTimeTable.Text = "Ε&κτύπωση Προγράμματος μαθητή"
		Me.msMainMenu_Print_StudentTimeTable.Visible = False
		'
		'msMainMenu_Print_TeacherTimeTable
		'
		Me.msMainMenu_Print_TeacherTimeTable.Name = "msMainMenu_Print_TeacherTimeTable"
		Me.msMainMenu_Print_TeacherTimeTable.Size = New System.Drawing.Size(354, 26)
		Me.msMainMenu_Print_TeacherTimeTable.Text = "Εκτύπωση Προγράμματος Κα&θηγητή"
		Me.msMainMenu_Print_TeacherTimeTable.Visible = False
		'
		'msMainMenu_Print_RoomTimeTable
		'
		Me.msMainMenu_Print_RoomTimeTable.Name = "msMainMenu_Print_RoomTimeTable"
		Me.msMainMenu_Print_RoomTimeTable.Size = New System.Drawing.Size(354, 26)
		Me.msMainMenu_Print_RoomTimeTable.Text = "Εκτύπωση Προγράμματος Αίθουσας"
		'
		'msMainMenu_Print_DailyAbsenceReport
		'
		Me.msMainMenu_Print_DailyAbsenceReport.Name = "msMainMenu_Print_DailyAbsenceReport"
		Me.msMainMenu_Print_DailyAbsenceReport.Size = New System.Drawing.Size(354, 26)
		Me.msMainMenu_Print_DailyAbsenceReport.Text = "Απουσίες Ημέρας"
		Me.msMainMenu_Print_DailyAbsenceReport.Visible = False
		'
		'msMainMenu_Search
		'
		Me.msMainMenu_Search.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msMainMenu_Search_Student, Me.msMainMenu_Search_Teacher, Me.msMainMenu_Search_Room, Me.msMainMenu_Search_SpecialDuties, Me.msMainMenu_Search_StudentTeacher, Me.msMainMenu_Search_StudentContacts, Me.msMainMenu_Search_TeacherContacts})
		Me.msMainMenu_Search.Name = "msMainMenu_Search"
		Me.msMainMenu_Search.Size = New System.Drawing.Size(101, 25)
		Me.msMainMenu_Search.Text = "Ανα&ζήτηση"
		'
		'msMainMenu_Search_Student
		'
		Me.msMainMenu_Search_Student.Name = "msMainMenu_Search_Student"
		Me.msMainMenu_Search_Student.Size = New System.Drawing.Size(250, 26)
		Me.msMainMenu_Search_Student.Text = "&Μαθητή"
		'
		'msMainMenu_Search_Teacher
		'
		Me.msMainMenu_Search_Teacher.Name = "msMainMenu_Search_Teacher"
		Me.msMainMenu_Search_Teacher.Size = New System.Drawing.Size(250, 26)
		Me.msMainMenu_Search_Teacher.Text = "&Καθηγητή"
		'
		'msMainMenu_Search_Room
		'
		Me.msMainMenu_Search_Room.Name = "msMainMenu_Search_Room"
		Me.msMainMenu_Search_Room.Size = New System.Drawing.Size(250, 26)
		Me.msMainMenu_Search_Room.Text = "&Αίθουσας"
		'
		'msMainMenu_Search_SpecialDuties
		'
		Me.msMainMenu_Search_SpecialDuties.Name = "msMainMenu_Search_SpecialDuties"
		Me.msMainMenu_Search_SpecialDuties.Size = New System.Drawing.Size(250, 26)
		Me.msMainMenu_Search_SpecialDuties.Text = "&Πρόσθετου Καθήκοντος"
		'
		'msMainMenu_Search_StudentTeacher
		'
		Me.msMainMenu_Search_StudentTeacher.Name = "msMainMenu_Search_StudentTeacher"
		Me.msMainMenu_Search_StudentTeacher.Size = New System.Drawing.Size(250, 26)
		Me.msMainMenu_Search_StudentTeacher.Text = "Διδάσκοντα"
		'
		'msMainMenu_Search_StudentContacts
		'
		Me.msMainMenu_Search_StudentContacts.Name = "msMainMenu_Search_StudentContacts"
		Me.msMainMenu_Search_StudentContacts.Size = New System.Drawing.Size(250, 26)
		Me.msMainMenu_Search_StudentContacts.Text = "Επαφών Μαθητή"
		'
		'msMainMenu_Search_TeacherContacts
		'
		Me.msMainMenu_Search_TeacherContacts.Name = "msMainMenu_Search_TeacherContacts"
		Me.msMainMenu_Search_TeacherContacts.Size = New System.Drawing.Size(250, 26)
		Me.msMainMenu_Search_TeacherContacts.Text = "Επαφών Καθηγητή"
		'
		'msMainMenu_Substitutes
		'
		Me.msMainMenu_Substitutes.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msMainMenu_Substitutes_Create, Me.msMainMenu_Substitutes_View, Me.msMainMenu_Substitutes_My})
		Me.msMainMenu_Substitutes.Name = "msMainMenu_Substitutes"
		Me.msMainMenu_Substitutes.Size = New System.Drawing.Size(126, 25)
		Me.msMainMenu_Substitutes.Text = "Α&ναπληρώσεις"
		'
		'msMainMenu_Substitutes_Create
		'
		Me.msMainMenu_Substitutes_Create.Image = My.Resources.Resources.Substitutes
		Me.msMainMenu_Substitutes_Create.Name = "msMainMenu_Substitutes_Create"
		Me.msMainMenu_Substitutes_Create.Size = New System.Drawing.Size(279, 26)
		Me.msMainMenu_Substitutes_Create.Text = "&Δημιουργία Αναπληρώσεων"
		Me.msMainMenu_Substitutes_Create.Visible = False
		'
		'msMainMenu_Substitutes_View
		'
		Me.msMainMenu_Substitutes_View.Name = "msMainMenu_Substitutes_View"
		Me.msMainMenu_Substitutes_View.Size = New System.Drawing.Size(279, 26)
		Me.msMainMenu_Substitutes_View.Text = "Προβολή Αναπληρώσεων"
		'
		'msMainMenu_Substitutes_My
		'
		Me.msMainMenu_Substitutes_My.Name = "msMainMenu_Substitutes_My"
		Me.msMainMenu_Substitutes_My.Size = New System.Drawing.Size(279, 26)
		Me.msMainMenu_Substitutes_My.Text = "Οι αναπληρώσεις μου"
		'
		'msMainMenu_Help
		'
		Me.msMainMenu_Help.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msMainMenu_Help_Facebook, Me.msMainMenu_Help_UserGuide, Me.msMainMenu_Help_AdminGuide, Me.msMainMenu_Help_Templates, Me.msMainMenu_Help_About})
		Me.msMainMenu_Help.Name = "msMainMenu_Help"
		Me.msMainMenu_Help.Size = New System.Drawing.Size(79, 25)
		Me.msMainMenu_Help.Text = "&Βοήθεια"
		'
		'msMainMenu_Help_Facebook
		'
		Me.msMainMenu_Help_Facebook.Name = "msMainMenu_Help_Facebook"
		Me.msMainMenu_Help_Facebook.Size = New System.Drawing.Size(495, 26)
		Me.msMainMenu_Help_Facebook.Text = "Ενημέρωση για Προβλήματα Αναβαθμίσεις και Λειτουργίες"
		'
		'msMainMenu_Help_UserGuide
		'
		Me.msMainMenu_Help_UserGuide.Name = "msMainMenu_Help_UserGuide"
		Me.msMainMenu_Help_UserGuide.Size = New System.Drawing.Size(495, 26)
		Me.msMainMenu_Help_UserGuide.Text = "Οδηγός Χρήστη"
		'
		'msMainMenu_Help_AdminGuide
		'
		Me.msMainMenu_Help_AdminGuide.Name = "msMainMenu_Help_AdminGuide"
		Me.msMainMenu_Help_AdminGuide.Size = New System.Drawing.Size(495, 26)
		Me.msMainMenu_Help_AdminGuide.Text = "Οδηγός Διαχειριστή"
		'
		'msMainMenu_Help_Templates
		'
		Me.msMainMenu_Help_Templates.Name = "msMainMenu_Help_Templates"
		Me.msMainMenu_Help_Templates.Size = New System.Drawing.Size(495, 26)
		Me.msMainMenu_Help_Templates.Text = "Δείγματα Αρχείων"
		'
		'msMainMenu_Help_About
		'
		Me.msMainMenu_Help_About.Name = "msMainMenu_Help_About"
		Me.msMainMenu_Help_About.Size = New System.Drawing.Size(495, 26)
		Me.msMainMenu_Help_About.Text = "&Γενικά"
		'
		'msMainMenu_Admin
		'
		Me.msMainMenu_Admin.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msMainMenu_Admin_Students, Me.msMainMenu_Admin_Choices, Me.msMainMenu_Admin_AdminSettings, Me.msMainMenu_Admin_ViewEditSpecialDuties, Me.msMainMenu_Admin_ViewAlternateChanges, Me.msMainMenu_Admin_TeachersVisits, Me.msMainMenu_Admin_CustomImport, Me.msMainMenu_Admin_Xronodiagramma})
		Me.msMainMenu_Admin.Name = "msMainMenu_Admin"
		Me.msMainMenu_Admin.Size = New System.Drawing.Size(97, 25)
		Me.msMainMenu_Admin.Text = "&Διαχείριση"
		Me.msMainMenu_Admin.Visible = False
		'
		'msMainMenu_Admin_Students
		'
		Me.msMainMenu_Admin_Students.Image = My.Resources.Resources.StudentImage_48
		Me.msMainMenu_Admin_Students.Name = "msMainMenu_Admin_Students"
		Me.msMainMenu_Admin_Students.Size = New System.Drawing.Size(421, 26)
		Me.msMainMenu_Admin_Students.Text = "&Προβολή Στοιχείων Μαθητών - Καθηγητών"
		'
		'msMainMenu_Admin_Choices
		'
		Me.msMainMenu_Admin_Choices.Image = My.Resources.Resources.StudentChoicesImage_48
		Me.msMainMenu_Admin_Choices.Name = "msMainMenu_Admin_Choices"
		Me.msMainMenu_Admin_Choices.Size = New System.Drawing.Size(421, 26)
		Me.msMainMenu_Admin_Choices.Text = "&Επεξεργασία Στοιχείων Βάσης Δεδομένων"
		'
		'msMainMenu_Admin_AdminSettings
		'
		Me.msMainMenu_Admin_AdminSettings.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msMainMenu_Admin_AdminSettings_UsersAndSettings, Me.msMainMenu_Admin_AdminSettings_ViewEditAbsence, Me.msMainMenu_Admin_AdminSettings_OrphanEntries, Me.msMainMenu_Admin_AdminSettings_BackUp, Me.msMainMenu_Admin_AdminSettings_Restore, Me.msMainMenu_Admin_AdminSettings_DeleteNonStudents, Me.msMainMenu_Admin_AdminSettings_EditStudentSynd, Me.msMainMenu_Admin_AdminSettings_ExportSynd2Excel, Me.msMainMenu_Admin_AdminSettings_OrphanTmSynd, Me.msMainMenu_Admin_AdminSettings_GeneralSettings, Me.msMainMenu_Admin_AdminSettings_EditSyudentUsers, Me.msMainMenu_Admin_AdminSettings_StudentAccessSettings, Me.msMainMenu_Admin_AdminSettings_IncompleteTimeTable, Me.msMainMenu_Admin_AdminSettings_BackUpToLocalServer, Me.msMainMenu_Admin_AdminSettings_RestoreFromLocalServer})
		Me.msMainMenu_Admin_AdminSettings.Image = My.Resources.Resources.SettingsImage_48
		Me.msMainMenu_Admin_AdminSettings.Name = "msMainMenu_Admin_AdminSettings"
		Me.msMainMenu_Admin_AdminSettings.Size = New System.Drawing.Size(421, 26)
		Me.msMainMenu_Admin_AdminSettings.Text = "&Ρυθμίσεις Διαχειριστή"
		'
		'msMainMenu_Admin_AdminSettings_UsersAndSettings
		'
		Me.msMainMenu_Admin_AdminSettings_UsersAndSettings.Image = My.Resources.Resources.users
		Me.msMainMenu_Admin_AdminSettings_UsersAndSettings.Name = "msMainMenu_Admin_AdminSettings_UsersAndSettings"
		Me.msMainMenu_Admin_AdminSettings_UsersAndSettings.Size = New System.Drawing.Size(453, 26)
		Me.msMainMenu_Admin_AdminSettings_UsersAndSettings.Text = "Διαχείριση Χρηστών και Αρχικές Ρυθμίσεις"
		'
		'msMainMenu_Admin_AdminSettings_ViewEditAbsence
		'
		Me.msMainMenu_Admin_AdminSettings_ViewEditAbsence.Image = My.Resources.Resources.AbsenseSheet_48
		Me.msMainMenu_Admin_AdminSettings_ViewEditAbsence.Name = "msMainMenu_Admin_AdminSettings_ViewEditAbsence"
		Me.msMainMenu_Admin_AdminSettings_ViewEditAbsence.Size = New System.Drawing.Size(453, 26)
		Me.msMainMenu_Admin_AdminSettings_ViewEditAbsence.Text = "Προβολή Διαγραφή Απουσιών"
		'
		'msMainMenu_Admin_AdminSettings_OrphanEntries
		'
		Me.msMainMenu_Admin_AdminSettings_OrphanEntries.Name = "msMainMenu_Admin_AdminSettings_OrphanEntries"
		Me.msMainMenu_Admin_AdminSettings_OrphanEntries.Size = New System.Drawing.Size(453, 26)
		Me.msMainMenu_Admin_AdminSettings_OrphanEntries.Text = "Ορφανές Καταχωρήσεις"
		'
		'msMainMenu_Admin_AdminSettings_BackUp
		'
		Me.msMainMenu_Admin_AdminSettings_BackUp.Enabled = False
		Me.msMainMenu_Admin_AdminSettings_BackUp.Image = My.Resources.Resources.GreenBackupicon
		Me.msMainMenu_Admin_AdminSettings_BackUp.Name = "msMainMenu_Admin_AdminSettings_BackUp"
		Me.msMainMenu_Admin_AdminSettings_BackUp.Size = New System.Drawing.Size(453, 26)
		Me.msMainMenu_Admin_AdminSettings_BackUp.Text = "Εφεδρικό Αντίγραφο"
		'
		'msMainMenu_Admin_AdminSettings_Restore
		'
		Me.msMainMenu_Admin_AdminSettings_Restore.Enabled = False
		Me.msMainMenu_Admin_AdminSettings_Restore.Image = My.Resources.Resources.GreenBackupicon
		Me.msMainMenu_Admin_AdminSettings_Restore.Name = "msMainMenu_Admin_AdminSettings_Restore"
		Me.msMainMenu_Admin_AdminSettings_Restore.Size = New System.Drawing.Size(453, 26)
		Me.msMainMenu_Admin_AdminSettings_Restore.Text = "Ανάκτηση από Εφεδρικό Αντίγραφο"
		'
		'msMainMenu_Admin_AdminSettings_DeleteNonStudents
		'
		Me.msMainMenu_Admin_AdminSettings_DeleteNonStudents.Name = "msMainMenu_Admin_AdminSettings_DeleteNonStudents"
		Me.msMainMenu_Admin_AdminSettings_DeleteNonStudents.Size = New System.Drawing.Size(453, 26)
		Me.msMainMenu_Admin_AdminSettings_DeleteNonStudents.Text = "Διαγραφή καταχωρήσεων που δεν είναι καθηγητές"
		'
		'msMainMenu_Admin_AdminSettings_EditStudentSynd
		'
		Me.msMainMenu_Admin_AdminSettings_EditStudentSynd.Name = "msMainMenu_Admin_AdminSettings_EditStudentSynd"
		Me.msMainMenu_Admin_AdminSettings_EditStudentSynd.Size = New System.Drawing.Size(453, 26)
		Me.msMainMenu_Admin_AdminSettings_EditStudentSynd.Text = "Επεξεργασία Συνδιδασκαλιών Μαθητών"
		'
		'msMainMenu_Admin_AdminSettings_ExportSynd2Excel
		'
		Me.msMainMenu_Admin_AdminSettings_ExportSynd2Excel.Name = "msMainMenu_Admin_AdminSettings_ExportSynd2Excel"
		Me.msMainMenu_Admin_AdminSettings_ExportSynd2Excel.Size = New System.Drawing.Size(453, 26)
		Me.msMainMenu_Admin_AdminSettings_ExportSynd2Excel.Text = "Εξαγωγή συνδιδασκαλιών σε Excel"
		'
		'msMainMenu_Admin_AdminSettings_OrphanTmSynd
		'
		Me.msMainMenu_Admin_AdminSettings_OrphanTmSynd.Name = "msMainMenu_Admin_AdminSettings_OrphanTmSynd"
		Me.msMainMenu_Admin_AdminSettings_OrphanTmSynd.Size = New System.Drawing.Size(453, 26)
		Me.msMainMenu_Admin_AdminSettings_OrphanTmSynd.Text = "Ορφανές Καταχωρήσεις Τμημάτων/Συνδιδασκαλιών"
		'
		'msMainMenu_Admin_AdminSettings_GeneralSettings
		'
		Me.msMainMenu_Admin_AdminSettings_GeneralSettings.Name = "msMainMenu_Admin_AdminSettings_GeneralSettings"
		Me.msMainMenu_Admin_AdminSettings_GeneralSettings.Size = New System.Drawing.Size(453, 26)
		Me.msMainMenu_Admin_AdminSettings_GeneralSettings.Text = "Γενικές ρυθμίσεις"
		'
		'msMainMenu_Admin_AdminSettings_EditSyudentUsers
		'
		Me.msMainMenu_Admin_AdminSettings_EditSyudentUsers.Name = "msMainMenu_Admin_AdminSettings_EditSyudentUsers"
		Me.msMainMenu_Admin_AdminSettings_EditSyudentUsers.Size = New System.Drawing.Size(453, 26)
		Me.msMainMenu_Admin_AdminSettings_EditSyudentUsers.Text = "Διαχείριση Κωδικών Μαθητών"
		'
		'msMainMenu_Admin_AdminSettings_StudentAccessSettings
		'
		Me.msMainMenu_Admin_AdminSettings_StudentAccessSettings.Name = "msMainMenu_Admin_AdminSettings_StudentAccessSettings"
		Me.msMainMenu_Admin_AdminSettings_StudentAccessSettings.Size = New System.Drawing.Size(453, 26)
		Me.msMainMenu_Admin_AdminSettings_StudentAccessSettings.Text = "Ρυθμίσεις Πρόσβασης Μαθητών"
		'
		'msMainMenu_Admin_AdminSettings_IncompleteTimeTable
		'
		Me.msMainMenu_Admin_AdminSettings_IncompleteTimeTable.Name = "msMainMenu_Admin_AdminSettings_IncompleteTimeTable"
		Me.msMainMenu_Admin_AdminSettings_IncompleteTimeTable.Size = New System.Drawing.Size(453, 26)
		Me.msMainMenu_Admin_AdminSettings_IncompleteTimeTable.Text = "Έλεγχος Ωρολογίου Καθηγητών"
		'
		'msMainMenu_Admin_AdminSettings_BackUpToLocalServer
		'
		Me.msMainMenu_Admin_AdminSettings_BackUpToLocalServer.Name = "msMainMenu_Admin_AdminSettings_BackUpToLocalServer"
		Me.msMainMenu_Admin_AdminSettings_BackUpToLocalServer.Size = New System.Drawing.Size(453, 26)
		Me.msMainMenu_Admin_AdminSettings_BackUpToLocalServer.Text = "Δημιουργία εσωτερικού αντιγράφου"
		'
		'msMainMenu_Admin_AdminSettings_RestoreFromLocalServer
		'
		Me.msMainMenu_Admin_AdminSettings_RestoreFromLocalServer.Name = "msMainMenu_Admin_AdminSettings_RestoreFromLocalServer"
		Me.msMainMenu_Admin_AdminSettings_RestoreFromLocalServer.Size = New System.Drawing.Size(453, 26)
		Me.msMainMenu_Admin_AdminSettings_RestoreFromLocalServer.Text = "Ανάκτηση από εσωτερικό αντίγραφο"
		'
		'msMainMenu_Admin_ViewEditSpecialDuties
		'
		Me.msMainMenu_Admin_ViewEditSpecialDuties.Name = "msMainMenu_Admin_ViewEditSpecialDuties"
		Me.msMainMenu_Admin_ViewEditSpecialDuties.Size = New System.Drawing.Size(421, 26)
		Me.msMainMenu_Admin_ViewEditSpecialDuties.Text = "Πρ&οβολή/Επεξεργασία Πρόσθετων Καθηκόντων"
		'
		'msMainMenu_Admin_ViewAlternateChanges
		'
		Me.msMainMenu_Admin_ViewAlternateChanges.Name = "msMainMenu_Admin_ViewAlternateChanges"
		Me.msMainMenu_Admin_ViewAlternateChanges.Size = New System.Drawing.Size(421, 26)
		Me.msMainMenu_Admin_ViewAlternateChanges.Text = "Προβολή Εναλλαγών Προγράμματος"
		'
		'msMainMenu_Admin_TeachersVisits
		'
		Me.msMainMenu_Admin_TeachersVisits.Name = "msMainMenu_Admin_TeachersVisits"
		Me.msMainMenu_Admin_TeachersVisits.Size = New System.Drawing.Size(421, 26)
		Me.msMainMenu_Admin_TeachersVisits.Text = "Ωράριο Επισκέψεων Καθηγητών"
		'
		'msMainMenu_Admin_CustomImport
		'
		Me.msMainMenu_Admin_CustomImport.Name = "msMainMenu_Admin_CustomImport"
		Me.msMainMenu_Admin_CustomImport.Size = New System.Drawing.Size(421, 26)
		Me.msMainMenu_Admin_CustomImport.Text = "Προσαρμοσμένη Εισαγωγή Δεδομένων"
		'
		'msMainMenu_Admin_Xronodiagramma
		'
		Me.msMainMenu_Admin_Xronodiagramma.Name = "msMainMenu_Admin_Xronodiagramma"
		Me.msMainMenu_Admin_Xronodiagramma.Size = New System.Drawing.Size(421, 26)
		Me.msMainMenu_Admin_Xronodiagramma.Text = "Χρονοδιάγραμμα"
		'
		'msMainMenu_PO
		'
		Me.msMainMenu_PO.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msMainMenu_PO_EnterData, Me.msMainMenu_PO_ViewData})
		Me.msMainMenu_PO.Name = "msMainMenu_PO"
		Me.msMainMenu_PO.Size = New System.Drawing.Size(51, 25)
		Me.msMainMenu_PO.Text = "&Π.Ο."
		'
		'msMainMenu_PO_EnterData
		'
		Me.msMainMenu_PO_EnterData.Name = "msMainMenu_PO_EnterData"
		Me.msMainMenu_PO_EnterData.Size = New System.Drawing.Size(385, 26)
		Me.msMainMenu_PO_EnterData.Text = "&Καταχώρηση Βαθμολογίας - Παρατήρησης"
		'
		'msMainMenu_PO_ViewData
		'
		Me.msMainMenu_PO_ViewData.Name = "msMainMenu_PO_ViewData"
		Me.msMainMenu_PO_ViewData.Size = New System.Drawing.Size(385, 26)
		Me.msMainMenu_PO_ViewData.Text = "&Εμφάνιση Συγκεντρωτικής Κατάστασης"
		'
		'msMainMenu_Offense
		'
		Me.msMainMenu_Offense.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msMainMenu_Offense_New, Me.msMainMenu_Offense_Open, Me.msMainMenu_Offense_History})
		Me.msMainMenu_Offense.Name = "msMainMenu_Offense"
		Me.msMainMenu_Offense.Size = New System.Drawing.Size(108, 25)
		Me.msMainMenu_Offense.Text = "&Καταγγελίες"
		'
		'msMainMenu_Offense_New
		'
		Me.msMainMenu_Offense_New.Name = "msMainMenu_Offense_New"
		Me.msMainMenu_Offense_New.Size = New System.Drawing.Size(309, 26)
		Me.msMainMenu_Offense_New.Text = "Κ&αταχώριση Καταγγελίας"
		'
		'msMainMenu_Offense_Open
		'
		Me.msMainMenu_Offense_Open.Name = "msMainMenu_Offense_Open"
		Me.msMainMenu_Offense_Open.Size = New System.Drawing.Size(309, 26)
		Me.msMainMenu_Offense_Open.Text = "Ά&νοιγμα Καταγγελίας"
		'
		'msMainMenu_Offense_History
		'
		Me.msMainMenu_Offense_History.Name = "msMainMenu_Offense_History"
		Me.msMainMenu_Offense_History.Size = New System.Drawing.Size(309, 26)
		Me.msMainMenu_Offense_History.Text = "Ιστορικό καταγγελιών τμήματος"
		Me.msMainMenu_Offense_History.Visible = False
		'
		'msMainMenu_SMS
		'
		Me.msMainMenu_SMS.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msMainMenu_SMS_Send, Me.msMainMenu_SMS_Settings, Me.msMainMenu_SMS_Sent})
		Me.msMainMenu_SMS.Name = "msMainMenu_SMS"
		Me.msMainMenu_SMS.Size = New System.Drawing.Size(54, 25)
		Me.msMainMenu_SMS.Text = "&SMS"
		Me.msMainMenu_SMS.Visible = False
		'
		'msMainMenu_SMS_Send
		'
		Me.msMainMenu_SMS_Send.Name = "msMainMenu_SMS_Send"
		Me.msMainMenu_SMS_Send.Size = New System.Drawing.Size(188, 26)
		Me.msMainMenu_SMS_Send.Text = "&Αποστολή SMS"
		'
		'msMainMenu_SMS_Settings
		'
		Me.msMainMenu_SMS_Settings.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msMainMenu_SMS_Settings_ProviderSettings, Me.msMainMenu_SMS_Settings_EditPhoneNumbers, Me.msMainMenu_SMS_Settings_EditGroups})
		Me.msMainMenu_SMS_Settings.Name = "msMainMenu_SMS_Settings"
		Me.msMainMenu_SMS_Settings.Size = New System.Drawing.Size(188, 26)
		Me.msMainMenu_SMS_Settings.Text = "Ρυθμίσεις"
		Me.msMainMenu_SMS_Settings.Visible = False
		'
		'msMainMenu_SMS_Settings_ProviderSettings
		'
		Me.msMainMenu_SMS_Settings_ProviderSettings.Name = "msMainMenu_SMS_Settings_ProviderSettings"
		Me.msMainMenu_SMS_Settings_ProviderSettings.Size = New System.Drawing.Size(263, 26)
		Me.msMainMenu_SMS_Settings_ProviderSettings.Text = "Ρυθμίσεις Παροχέων SMS"
		'
		'msMainMenu_SMS_Settings_EditPhoneNumbers
		'
		Me.msMainMenu_SMS_Settings_EditPhoneNumbers.Name = "msMainMenu_SMS_Settings_EditPhoneNumbers"
		Me.msMainMenu_SMS_Settings_EditPhoneNumbers.Size = New System.Drawing.Size(263, 26)
		Me.msMainMenu_SMS_Settings_EditPhoneNumbers.Text = "Επεξεργασία Τηλεφώνων"
		'
		'msMainMenu_SMS_Settings_EditGroups
		'
		Me.msMainMenu_SMS_Settings_EditGroups.Name = "msMainMenu_SMS_Settings_EditGroups"
		Me.msMainMenu_SMS_Settings_EditGroups.Size = New System.Drawing.Size(263, 26)
		Me.msMainMenu_SMS_Settings_EditGroups.Text = "Επεξεργασία Ομάδων"
		'
		'msMainMenu_SMS_Sent
		'
		Me.msMainMenu_SMS_Sent.Name = "msMainMenu_SMS_Sent"
		Me.msMainMenu_SMS_Sent.Size = New System.Drawing.Size(188, 26)
		Me.msMainMenu_SMS_Sent.Text = "Απεσταλμένα"
		'
		'msMainMenu_YT
		'
		Me.msMainMenu_YT.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msMainMenu_YT_ClassAbsence, Me.msMainMenu_YT_JustifyAbsence, Me.msMainMenu_YT_StudentProfile, Me.msMainMenu_YT_Delay, Me.msMainMenu_YT_OffenceAssign})
		Me.msMainMenu_YT.Name = "msMainMenu_YT"
		Me.msMainMenu_YT.Size = New System.Drawing.Size(45, 25)
		Me.msMainMenu_YT.Text = "&Υ.Τ."
		Me.msMainMenu_YT.Visible = False
		'
		'msMainMenu_YT_ClassAbsence
		'
		Me.msMainMenu_YT_ClassAbsence.Name = "msMainMenu_YT_ClassAbsence"
		Me.msMainMenu_YT_ClassAbsence.Size = New System.Drawing.Size(275, 26)
		Me.msMainMenu_YT_ClassAbsence.Text = "&Απουσίες Τμήματος"
		Me.msMainMenu_YT_ClassAbsence.Visible = False
		'
		'msMainMenu_YT_JustifyAbsence
		'
		Me.msMainMenu_YT_JustifyAbsence.Name = "msMainMenu_YT_JustifyAbsence"
		Me.msMainMenu_YT_JustifyAbsence.Size = New System.Drawing.Size(275, 26)
		Me.msMainMenu_YT_JustifyAbsence.Text = "&Δικαιολόγηση Απουσιών"
		Me.msMainMenu_YT_JustifyAbsence.Visible = False
		'
		'msMainMenu_YT_StudentProfile
		'
		Me.msMainMenu_YT_StudentProfile.Name = "msMainMenu_YT_StudentProfile"
		Me.msMainMenu_YT_StudentProfile.Size = New System.Drawing.Size(275, 26)
		Me.msMainMenu_YT_StudentProfile.Text = "&Προφίλ Μαθητή"
		Me.msMainMenu_YT_StudentProfile.Visible = False
		'
		'msMainMenu_YT_Delay
		'
		Me.msMainMenu_YT_Delay.Name = "msMainMenu_YT_Delay"
		Me.msMainMenu_YT_Delay.Size = New System.Drawing.Size(275, 26)
		Me.msMainMenu_YT_Delay.Text = "Διαχείριση &Καθυστερήσεων"
		Me.msMainMenu_YT_Delay.Visible = False
		'
		'msMainMenu_YT_OffenceAssign
		'
		Me.msMainMenu_YT_OffenceAssign.Name = "msMainMenu_YT_OffenceAssign"
		Me.msMainMenu_YT_OffenceAssign.Size = New System.Drawing.Size(275, 26)
		Me.msMainMenu_YT_OffenceAssign.Text = "Διαχείριση Π&οινών"
		Me.msMainMenu_YT_OffenceAssign.Visible = False
		'
		'msMainMenu_COVID
		'
		Me.msMainMenu_COVID.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msMainMenu_COVID_ManageTests, Me.msMainMenu_COVID_CheckTests, Me.msMainMenu_COVID_KrousmataEpafes})
		Me.msMainMenu_COVID.Name = "msMainMenu_COVID"
		Me.msMainMenu_COVID.Size = New System.Drawing.Size(69, 25)
		Me.msMainMenu_COVID.Text = "COVID"
		'
		'msMainMenu_COVID_ManageTests
		'
		Me.msMainMenu_COVID_ManageTests.Name = "msMainMenu_COVID_ManageTests"
		Me.msMainMenu_COVID_ManageTests.Size = New System.Drawing.Size(294, 26)
		Me.msMainMenu_COVID_ManageTests.Text = "Διαχείριση Τεστ Μαθητών"
		'
		'msMainMenu_COVID_CheckTests
		'
		Me.msMainMenu_COVID_CheckTests.Name = "msMainMenu_COVID_CheckTests"
		Me.msMainMenu_COVID_CheckTests.Size = New System.Drawing.Size(294, 26)
		Me.msMainMenu_COVID_CheckTests.Text = "Έλεγχος για ληγμένα Safe Pass"
		'
		'msMainMenu_COVID_KrousmataEpafes
		'
		Me.msMainMenu_COVID_KrousmataEpafes.Name = "msMainMenu_COVID_KrousmataEpafes"
		Me.msMainMenu_COVID_KrousmataEpafes.Size = New System.Drawing.Size(294, 26)
		Me.msMainMenu_COVID_KrousmataEpafes.Text = "Κρούσματα - Επαφές"
		'
		'lblSchoolName
		'
		Me.lblSchoolName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblSchoolName.Font = New System.Drawing.Font("Microsoft Sans Serif", 25.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
		Me.lblSchoolName.Location = New System.Drawing.Point(12, 38)
		Me.lblSchoolName.Name = "lblSchoolName"
		Me.lblSchoolName.Size = New System.Drawing.Size(877, 39)
		Me.lblSchoolName.TabIndex = 23
		Me.lblSchoolName.Text = "<<Σχολείο>>"
		Me.lblSchoolName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'cmdFaultReport
		'
		Me.cmdFaultReport.Anchor = System.Windows.Forms.AnchorStyles.Top
		Me.cmdFaultReport.Location = New System.Drawing.Point(321, 221)
		Me.cmdFaultReport.Name = "cmdFaultReport"
		Me.cmdFaultReport.Size = New System.Drawing.Size(115, 90)
		Me.cmdFaultReport.TabIndex = 24
		Me.cmdFaultReport.Text = "Αναφορά Βλάβης"
		Me.cmdFaultReport.UseVisualStyleBackColor = True
		'
		'cmdExams
		'
		Me.cmdExams.Anchor = System.Windows.Forms.AnchorStyles.Top
		Me.cmdExams.Location = New System.Drawing.Point(29, 179)
		Me.cmdExams.Name = "cmdExams"
		Me.cmdExams.Size = New System.Drawing.Size(115, 35)
		Me.cmdExams.TabIndex = 25
		Me.cmdExams.Text = "Εξετάσεις"
		Me.cmdExams.UseVisualStyleBackColor = True
		Me.cmdExams.Visible = False
		'
		'cmdRegistration
		'
		Me.cmdRegistration.Anchor = System.Windows.Forms.AnchorStyles.Top
		Me.cmdRegistration.Location = New System.Drawing.Point(175, 178)
		Me.cmdRegistration.Name = "cmdRegistration"
		Me.cmdRegistration.Size = New System.Drawing.Size(115, 36)
		Me.cmdRegistration.TabIndex = 26
		Me.cmdRegistration.Text = "Εγγραφές"
		Me.cmdRegistration.UseVisualStyleBackColor = True
		Me.cmdRegistration.Visible = False
		'
		'cmdExcusePermit
		'
		Me.cmdExcusePermit.Anchor = System.Windows.Forms.AnchorStyles.Top
		Me.cmdExcusePermit.Location = New System.Drawing.Point(321, 179)
		Me.cmdExcusePermit.Name = "cmdExcusePermit"
		Me.cmdExcusePermit.Size = New System.Drawing.Size(115, 35)
		Me.cmdExcusePermit.TabIndex = 27
		Me.cmdExcusePermit.Text = "Άδ. Εισό./Εξό"
		Me.cmdExcusePermit.UseVisualStyleBackColor = True
		Me.cmdExcusePermit.Visible = False
		'
		'btnClubs
		'
		Me.btnClubs.Anchor = System.Windows.Forms.AnchorStyles.Top
		Me.btnClubs.Enabled = False
		Me.btnClubs.Location = New System.Drawing.Point(467, 179)
		Me.btnClubs.Name = "btnClubs"
		Me.btnClubs.Size = New System.Drawing.Size(115, 35)
		Me.btnClubs.TabIndex = 28
		Me.btnClubs.Text = "Όμιλοι"
		Me.btnClubs.UseVisualStyleBackColor = True
		Me.btnClubs.Visible = False
		'
		'btnStudentSmallLeave
		'
		Me.btnStudentSmallLeave.Anchor = System.Windows.Forms.AnchorStyles.Top
		Me.btnStudentSmallLeave.Location = New System.Drawing.Point(613, 179)
		Me.btnStudentSmallLeave.Name = "btnStudentSmallLeave"
		Me.btnStudentSmallLeave.Size = New System.Drawing.Size(115, 34)
		Me.btnStudentSmallLeave.TabIndex = 29
		Me.btnStudentSmallLeave.Text = "Αποχώρηση"
		Me.btnStudentSmallLeave.UseVisualStyleBackColor = True
		Me.btnStudentSmallLeave.Visible = False
		'
		'Label1
		'
		Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Label1.BackColor = System.Drawing.Color.Black
		Me.Label1.Location = New System.Drawing.Point(29, 427)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(845, 5)
		Me.Label1.TabIndex = 30
		Me.Label1.Text = "L"
		'
		'btnSpecialNeeds
		'
		Me.btnSpecialNeeds.Anchor = System.Windows.Forms.AnchorStyles.Top
		Me.btnSpecialNeeds.Location = New System.Drawing.Point(759, 179)
		Me.btnSpecialNeeds.Name = "btnSpecialNeeds"
		Me.btnSpecialNeeds.Size = New System.Drawing.Size(115, 34)
		Me.btnSpecialNeeds.TabIndex = 31
		Me.btnSpecialNeeds.Text = "Ειδική Αγωγή"
		Me.btnSpecialNeeds.UseVisualStyleBackColor = True
		Me.btnSpecialNeeds.Visible = False
		'
		'frmMain
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoScroll = True
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(906, 441)
		Me.Controls.Add(Me.btnSpecialNeeds)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.btnStudentSmallLeave)
		Me.Controls.Add(Me.btnClubs)
		Me.Controls.Add(Me.cmdExcusePermit)
		Me.Controls.Add(Me.cmdRegistration)
		Me.Controls.Add(Me.cmdExams)
		Me.Controls.Add(Me.cmdFaultReport)
		Me.Controls.Add(Me.lblSchoolName)
		Me.Controls.Add(Me.pbReport)
		Me.Controls.Add(Me.cmdActivities)
		Me.Controls.Add(Me.cmdDeclareTest)
		Me.Controls.Add(Me.cmdLogOut)
		Me.Controls.Add(Me.cmdYlh)
		Me.Controls.Add(Me.cmdReports)
		Me.Controls.Add(Me.cmdTotals)
		Me.Controls.Add(Me.cmdExit)
		Me.Controls.Add(Me.cmdSettings)
		Me.Controls.Add(Me.cmdAbsence)
		Me.Controls.Add(Me.cmdTimeTable)
		Me.Controls.Add(Me.msMainMenu)
		Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MainMenuStrip = Me.msMainMenu
		Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
		Me.Name = "frmMain"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Melvirel"
		Me.msMainMenu.ResumeLayout(False)
		Me.msMainMenu.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
