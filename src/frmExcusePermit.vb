' Designer-generated part of a Windows form for recording student excuse permits, declaring its
' controls and the state fields the form works with. The controls come in two parallel sets, one
' plain and one suffixed "_In", each with a student grid, reason box, date and time pickers and
' contact box, plus menu items and toolbar buttons for new, open, save, print and delete. The
' "_In_Out" fields have the same control types but stay Nothing until code assigns them. The
' constructor builds the controls, and Dispose releases the designer's component container before
' the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmExcusePermit
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Five grid columns, repeated with an "_In" suffix further down for the second grid.
    ''' </summary>
    Friend WithEvents ID As DataGridViewTextBoxColumn
    Friend WithEvents AM As DataGridViewTextBoxColumn
    Friend WithEvents LastName As DataGridViewTextBoxColumn
    Friend WithEvents FirstName As DataGridViewTextBoxColumn
    Friend WithEvents stClass As DataGridViewTextBoxColumn
    Friend WithEvents Label3 As Label
    Friend WithEvents dtpReturnDateTime As DateTimePicker
    ''' <summary>
    ''' The leave moment is split into separate date and time pickers, while the return moment uses
    ''' a single picker.
    ''' </summary>
    Friend WithEvents dtpLeaveDateTime_Time As DateTimePicker
    Friend WithEvents dtpLeaveDateTime_Date As DateTimePicker
    Friend WithEvents Label2 As Label
    Friend WithEvents txtReason As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents rtbContactDetails As RichTextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents mnuFile As ToolStripMenuItem
    Friend WithEvents mnuFile_Save As ToolStripMenuItem
    Friend WithEvents mnuFile_Print As ToolStripMenuItem
    Friend WithEvents mnuFile_Open As ToolStripMenuItem
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents tsbSave As ToolStripButton
    Friend WithEvents tsbPrint As ToolStripButton
    Friend WithEvents tsbOpen As ToolStripButton
    Friend WithEvents mnuFile_New As ToolStripMenuItem
    Friend WithEvents tsbNew As ToolStripButton
    Friend WithEvents mnuFile_Delete As ToolStripMenuItem
    Friend WithEvents tsbDelete As ToolStripButton
    Friend WithEvents rtbContactDetails_In As RichTextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents dtpLeaveDateTime_Time_In As DateTimePicker
    Friend WithEvents dtpLeaveDateTime_Date_In As DateTimePicker
    Friend WithEvents Label7 As Label
    Friend WithEvents txtReason_In As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents dgvStudents_In As DataGridView
    Friend WithEvents Label9 As Label
    Friend WithEvents tvStudents_In As TreeView
    Friend WithEvents txtContacted As TextBox
    Friend WithEvents ID_In As DataGridViewTextBoxColumn
    Friend WithEvents AM_In As DataGridViewTextBoxColumn
    Friend WithEvents LastName_In As DataGridViewTextBoxColumn
    Friend WithEvents FirstName_In As DataGridViewTextBoxColumn
    Friend WithEvents stClass_In As DataGridViewTextBoxColumn
    Friend WithEvents cbJustify_In As ComboBox
    Friend WithEvents Label10 As Label

    Private OpenAsGroup As Boolean = False
    Private tblExcusePermitID As Integer = -1
    Private GroupID As Integer = -1 ' in case a group of students has been chosen (check the box)
    Private is_Dirty As Boolean = False

    ' Input/Output fields to input or display data
    Private tvStudents_In_Out As TreeView
    Private dgvStudents_In_Out As DataGridView

    Private txtReason_In_Out As TextBox

    Private dtpLeaveDateTime_Date_In_Out As DateTimePicker
    Private dtpLeaveDateTime_Time_In_Out As DateTimePicker

    ''' <summary>
    ''' Public, unlike the other "_In_Out" fields, so code outside the form can read or replace it.
    ''' </summary>
    Public rtbContactDetails_In_Out As RichTextBox

    ''' <summary>
    ''' One string per grid column name, each Nothing until assigned.
    ''' </summary>
    Private ch_ID As String
    Private ch_AM As String
    Private ch_LastName As String
    Private ch_FirstName As String
    Private ch_stClass As String

    Private CallsCount As Integer = 0

    Private SavePermitDisabled As Boolean = False

    ''' <summary>
    ''' Paging starts at page 1 with LastRec at 0.
    ''' </summary>
    Private PageNo As Integer = 1
    Private LastRec As Integer = 0

    ''' <summary>
    ''' Until InitializeComponent runs, every WithEvents control field is Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even if disposing the container throws.
        Try
            ' When disposing is False, only the base Dispose runs, and components may be Nothing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
