Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents cmdTimeTable As System.Windows.Forms.Button
    Friend WithEvents cmdAbsence As System.Windows.Forms.Button
    Friend WithEvents cmdSettings As System.Windows.Forms.Button
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmdTotals As System.Windows.Forms.Button
    Friend WithEvents cmdReports As System.Windows.Forms.Button
    Friend WithEvents cmdYlh As System.Windows.Forms.Button
    Friend WithEvents ofdCompletedDatabase As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cmdLogOut As System.Windows.Forms.Button
    Friend WithEvents cmdDeclareTest As System.Windows.Forms.Button
    Friend WithEvents bwSaveAbsents As System.ComponentModel.BackgroundWorker
    Friend WithEvents bwDeleteAbsents As System.ComponentModel.BackgroundWorker
    Friend WithEvents bwCopyTableTaughtMaterial_ As System.ComponentModel.BackgroundWorker
    Friend WithEvents bwCopyTableAbsence_ As System.ComponentModel.BackgroundWorker
    Friend WithEvents bwCopyTableStudents_ As System.ComponentModel.BackgroundWorker
    Friend WithEvents bwCopyTableStudentChoices_ As System.ComponentModel.BackgroundWorker
    Friend WithEvents bwCopyTableTimeTable_ As System.ComponentModel.BackgroundWorker
    Friend WithEvents bwCopytblDeclareTestTable_ As System.ComponentModel.BackgroundWorker
    Friend WithEvents bwCopytblUsersTable_ As System.ComponentModel.BackgroundWorker
    Friend WithEvents bwCopyTableSettings_ As System.ComponentModel.BackgroundWorker
    Friend WithEvents bwCopyTableTeachers_ As System.ComponentModel.BackgroundWorker
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents cmdActivities As System.Windows.Forms.Button
    Friend WithEvents bwCopyTableActivities_ As System.ComponentModel.BackgroundWorker
    Friend WithEvents bwChangeBackToLocal As System.ComponentModel.BackgroundWorker
    Friend WithEvents bwCopyTableAbsentsForAllTeachers As System.ComponentModel.BackgroundWorker
    Friend WithEvents pbReport As System.Windows.Forms.ProgressBar
    Friend WithEvents bwFetchFromRemoteServerToLocal As System.ComponentModel.BackgroundWorker
    Friend WithEvents msMainMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents msMainMenu_File As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_File_LogOut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_File_Exit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Print As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Print_Print5x As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Print_ClassAbsence As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Admin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Admin_Students As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Admin_Choices As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msMainMenu_Admin_AdminSettings As System.Windows.Forms.ToolStripMenuItem
End Class
