' Declares the Windows Forms part of a clubs form. The constructor builds the controls and Dispose
' releases them. The class also holds form-level state for context-menu positions, report options
' and paging across printed pages. All of these fields are shared by every method of the partial
' class.
Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmClubs
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' InitializeComponent must run before anything touches a WithEvents control field. Until then
    ''' those fields are Nothing, and no Handles clause is bound to them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' disposing is True only on an explicit Dispose call. components stays Nothing when
            ' the form holds no container-owned components, so the check avoids calling Dispose on
            ' Nothing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Because this sits in Finally, the base form still releases its handle and child
            ' controls even if components.Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents txtDescr As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtMaxSt As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents chkVisible As System.Windows.Forms.CheckBox
    Friend WithEvents chkApproved As System.Windows.Forms.CheckBox
    Friend WithEvents chkLocked As System.Windows.Forms.CheckBox
    Friend WithEvents tvStudents As System.Windows.Forms.TreeView
    Friend WithEvents dgvStudentClubChoices As System.Windows.Forms.DataGridView
    Friend WithEvents cmsClubs As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents dgvTeachersClubChoices As System.Windows.Forms.DataGridView
    Friend WithEvents cmsTeacherClubs As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents msPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msPrint_Clubs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msPrint_Clubs_ClubDescription As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msPrint_Clubs_ClubCountTeachers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msPrint_Clubs_All As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmbRooms As System.Windows.Forms.ComboBox
    Friend WithEvents msPrint_Students As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msPrint_Students_Clubs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msPrint_Students_Clubs_Presence As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msPrint_Students_Clubs_Telephones As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msPrint_Students_Class As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msPrint_Students_Class_ChoseClub As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msPrint_Students_Class_ChoseClub_All As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msPrint_Students_Clubs_Presence_All As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msPrint_Students_Clubs_Telephones_All As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msPrint_Students_Class_ChoseClub2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msPrint_Students_Class_ChoseClub2_All As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msPrint_ClubSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnEditClub As System.Windows.Forms.Button
    Friend WithEvents btnNewClub As System.Windows.Forms.Button
    Friend WithEvents lblSelectedClubName As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    ''' <summary>
    ''' Unlike the controls above, this TreeView is not declared WithEvents, so Handles clauses
    ''' cannot bind events to it.
    ''' </summary>
    Private tvStudents_Active As TreeView


#End Region


    ''' <summary>
    ''' Dim at class level makes this and the following fields Private to the form, with values kept
    ''' for the form's lifetime.
    ''' </summary>
    Dim CountRecurrence As Integer = 0

    'Context Menu - Deputy 
    Dim mnuColumnIndex As Integer
    ''' <summary>
    ''' Both indices default to 0, which is also a valid first row and column. So 0 cannot tell "no
    ''' cell recorded" apart from the top-left cell.
    ''' </summary>
    Dim mnuRowIndex As Integer

    'Variables
    Dim Include_Teachers As Boolean = True
    Dim Include_Description As Boolean = True
    Dim Include_SrudentCount As Boolean = True
    ''' <summary>
    ''' All four inclusion flags start True, so every optional part is included until something sets
    ''' a flag False.
    ''' </summary>
    Dim Include_Class As Boolean = True
    ''' <summary>
    ''' Page numbering starts at 1, while the two record positions below start at 0.
    ''' </summary>
    Dim PageNo As Integer = 1
    Dim LastRec As Integer = 0          'Εγγραφή στην εργασία όπου σταμάτησε
    Dim LastRec2 As Integer = 0         'Εγγραφή στην εργασία όπου σταμάτησε

    'Print settings
    Dim PrintBackPage As Boolean = False              'Added 6/2019
    ''' <summary>
    ''' Both print options start False.
    ''' </summary>
    Dim ForcePrintClubCatalogue As Boolean = False    'Added 6/2019
    Dim clubs_doNOTprintAM As Boolean = False
    ''' <summary>
    ''' In Visual Basic, (1) is the upper bound, so this array has two elements, indexes 0 and 1.
    ''' Both start as Nothing.
    ''' </summary>
    Dim PrintClubCatalogues_Settings(1) As String
    ''' <summary>
    ''' Like the array above, this one holds two strings, at indexes 0 and 1, both Nothing at first.
    ''' </summary>
    Dim PrintStudentCatalogues_Settings(1) As String

End Class
