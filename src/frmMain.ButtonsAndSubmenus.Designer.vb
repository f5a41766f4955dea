Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents msMainMenu_Print_TeacherTimeTable As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bwAutoBackUp As System.ComponentModel.BackgroundWorker
    Friend WithEvents msMainMenu_Substitutes_My As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_SMS_Settings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_SMS_Settings_ProviderSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_SMS_Settings_EditPhoneNumbers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_SMS_Settings_EditGroups As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_SMS_Sent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdFaultReport As System.Windows.Forms.Button
    Friend WithEvents msMainMenu_Admin_AdminSettings_EditSyudentUsers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Admin_AdminSettings_StudentAccessSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdExams As System.Windows.Forms.Button
    Friend WithEvents cmdRegistration As System.Windows.Forms.Button
    Friend WithEvents cmdExcusePermit As System.Windows.Forms.Button
    Friend WithEvents btnClubs As System.Windows.Forms.Button
    Friend WithEvents msMainMenu_YT_Delay As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BwAutoSMS As System.ComponentModel.BackgroundWorker
    Friend WithEvents msMainMenu_Admin_TeachersVisits As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Admin_AdminSettings_IncompleteTimeTable As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Help_Facebook As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_YT_OffenceAssign As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Admin_CustomImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Help_UserGuide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Help_AdminGuide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Help_Templates As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Print_DailyAbsenceReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MsMainMenu_Print_TmSyndCatalog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Admin_AdminSettings_RestoreFromLocalServer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Admin_AdminSettings_BackUpToLocalServer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Search_StudentTeacher As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Search_StudentContacts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Search_TeacherContacts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Print_RoomTimeTable As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_COVID As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_COVID_ManageTests As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_COVID_CheckTests As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_COVID_KrousmataEpafes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnStudentSmallLeave As System.Windows.Forms.Button
    Friend WithEvents Label1 As Label
    Friend WithEvents btnSpecialNeeds As Button
End Class
