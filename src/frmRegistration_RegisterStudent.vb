' Declares the student registration form's controls and its per-instance state as fields of a
' partial Form class. WithEvents on each control lets handler methods in the class bind to its
' events through Handles clauses. The Variables region holds values that persist across calls on
' one form instance.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Yes and No answers use separate CheckBox controls, which can be checked independently, so
    ''' both or neither can be ticked at once unless code clears the other.
    ''' </summary>
    Friend WithEvents chkPublishPhotos_Yes As System.Windows.Forms.CheckBox
    Friend WithEvents lblPublishPhotos As System.Windows.Forms.Label
    Friend WithEvents chkLeaveAfter6_No As System.Windows.Forms.CheckBox
    Friend WithEvents chkLeaveAfter6_Yes As System.Windows.Forms.CheckBox
    Friend WithEvents lblLeaveAfter6 As System.Windows.Forms.Label
    Friend WithEvents mnuFile_PrintOnlyReg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label115 As System.Windows.Forms.Label
    ''' <summary>
    ''' Typed as a ComboBox despite its txt prefix, so it can offer a list as well as accept typed
    ''' text.
    ''' </summary>
    Friend WithEvents txtOMP As System.Windows.Forms.ComboBox
    Friend WithEvents mnuFile_PrintAllReg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_PrintAllReg_ClassA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_PrintAllReg_ClassA_This As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_PrintAllReg_ClassA_Prev As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label116 As System.Windows.Forms.Label
    Friend WithEvents txtM_Origin_Town As System.Windows.Forms.TextBox
    Friend WithEvents txtF_Origin_Town As System.Windows.Forms.TextBox
    Friend WithEvents txtMotherRefugee_ID As System.Windows.Forms.TextBox
    Friend WithEvents txtFatherRefugee_ID As System.Windows.Forms.TextBox
    Friend WithEvents chklblOutOfSchoolActivities_No As System.Windows.Forms.CheckBox
    Friend WithEvents chklblOutOfSchoolActivities_Yes As System.Windows.Forms.CheckBox
    Friend WithEvents lblOutOfSchoolActivities As System.Windows.Forms.Label
    Friend WithEvents mnuSettings_ExportAll_CSV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSettings_LoadData_MySchool As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSettings_LoadData_OtherSchool As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    Friend WithEvents mnuSettings_Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSettings_Delete_NotRegistered As System.Windows.Forms.ToolStripMenuItem

#Region "Variables"
    ''' <summary>
    ''' Public, so code outside the form can read or set it; as an Integer it holds 0 until
    ''' assigned.
    ''' </summary>
    Public _StudentID As Integer
    Private is_Dirty As Boolean
    ''' <summary>
    ''' Dim at class level makes these fields Private; the numbers start at 0, the flags at False
    ''' and the string at Nothing.
    ''' </summary>
    Dim printTmSynd As String
    Dim PageNo As Integer
    Dim LastRec As Integer
    Dim prevemaillength As Integer
    Dim PrintAll_A As Boolean
    Dim PrintPrevYear As Boolean
    Dim prevID As Integer
#End Region
End Class
