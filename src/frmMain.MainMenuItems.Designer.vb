Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents msMainMenu_Admin_AdminSettings_UsersAndSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Admin_AdminSettings_ViewEditAbsence As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Admin_AdminSettings_OrphanEntries As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Admin_AdminSettings_BackUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Substitutes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Substitutes_Create As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Help As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Help_About As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Search As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Search_Student As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Search_Teacher As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Search_Room As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Admin_ViewEditSpecialDuties As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Offense As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Offense_New As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Search_SpecialDuties As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Substitutes_View As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Admin_AdminSettings_DeleteNonStudents As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Offense_Open As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_PO As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_PO_EnterData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_PO_ViewData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Offense_History As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Admin_ViewAlternateChanges As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Admin_AdminSettings_Restore As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Admin_AdminSettings_ExportSynd2Excel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bwSendUsageStatistics As System.ComponentModel.BackgroundWorker
    Friend WithEvents msMainMenu_Admin_AdminSettings_OrphanTmSynd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Print_PhotoCatalog As ToolStripMenuItem
    Friend WithEvents msMainMenu_SMS As ToolStripMenuItem
    Friend WithEvents msMainMenu_SMS_Send As ToolStripMenuItem
    Friend WithEvents msMainMenu_Admin_AdminSettings_GeneralSettings As ToolStripMenuItem
    Friend WithEvents msMainMenu_Print_ClassAbsence_Class As ToolStripMenuItem
    Friend WithEvents msMainMenu_Print_ClassAbsence_Teacher As ToolStripMenuItem
    Friend WithEvents msMainMenu_YT As ToolStripMenuItem
    Friend WithEvents msMainMenu_YT_ClassAbsence As ToolStripMenuItem
    Friend WithEvents msMainMenu_YT_JustifyAbsence As ToolStripMenuItem
    Friend WithEvents msMainMenu_YT_StudentProfile As ToolStripMenuItem
    Friend WithEvents lblSchoolName As Label
    Friend WithEvents msMainMenu_Admin_AdminSettings_EditStudentSynd As ToolStripMenuItem
    Friend WithEvents msMainMenu_Print_StudentTimeTable As ToolStripMenuItem
End Class
