' The class builds a Windows Forms window. Its tab pages each hold a DataGridView, and a menu
' strip holds print, settings and add items, with progress bars and labels alongside. The
' constructor creates all these controls through InitializeComponent. Dispose releases the
' component container before the base form. The form-level fields below start as zero or one
' counters, False flags and strings, ready for code that reads them after construction.
Imports System.Data.Odbc
Imports Melvirel.Functions
Imports Excel = Microsoft.Office.Interop.Excel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmStudentSpecialNeeds
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must run before any control field is touched, because each of those
    ''' fields stays Nothing until this call creates and wires the control.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally guarantees that MyBase.Dispose still runs if disposing the component
        ' container throws.
        Try
            ' The check skips the container when disposing is False, meaning the call came from
            ' finalization. It also skips it when no non-visual component was ever added, leaving
            ' components as Nothing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring the controls WithEvents lets Handles clauses bind to them. Assigning a new
    ''' instance to one of these fields moves those handlers onto the new control.
    ''' </summary>
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents dgvSpecialNeedsStudents As System.Windows.Forms.DataGridView
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrint_All As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblTotal As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents dgvSpecialNeedsStudents_perTeacher As System.Windows.Forms.DataGridView
    Friend WithEvents dgvTeachers As System.Windows.Forms.DataGridView
    Friend WithEvents lblTeacherName As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tpOmadiki As System.Windows.Forms.TabPage
    Friend WithEvents dgvOmadiki As System.Windows.Forms.DataGridView
    Friend WithEvents tpAtomiki As System.Windows.Forms.TabPage
    Friend WithEvents dgvAtomiki As System.Windows.Forms.DataGridView
    Friend WithEvents tpAkohs As System.Windows.Forms.TabPage
    Friend WithEvents dgvAkohs As System.Windows.Forms.DataGridView
    Friend WithEvents tpOrasis As System.Windows.Forms.TabPage
    Friend WithEvents dgvOrasis As System.Windows.Forms.DataGridView
    Friend WithEvents tpMetagrafeis As System.Windows.Forms.TabPage
    Friend WithEvents dgvMetagrafeis As System.Windows.Forms.DataGridView
    Friend WithEvents tpMonoApallagesDieykplinseis As System.Windows.Forms.TabPage
    Friend WithEvents dgvMonoApallagesDiefkolinseis As System.Windows.Forms.DataGridView
    Friend WithEvents tpKatoikon As System.Windows.Forms.TabPage
    Friend WithEvents dgvKatoikon As System.Windows.Forms.DataGridView
    Friend WithEvents mnuPrint_Axiologisi_stirixis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSettings_GeneralSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAddHomeTeachers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrint_AxiologisiMathiti_Mh_Exetazomena As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pbSelectedStudentsToPrint As System.Windows.Forms.ProgressBar
    Friend WithEvents pbSelectedTeachersToPrint As System.Windows.Forms.ProgressBar
    Friend WithEvents lblPrintingMessage As System.Windows.Forms.Label
    Friend WithEvents tpMyStudents As System.Windows.Forms.TabPage
    Friend WithEvents dgvMyStudents As System.Windows.Forms.DataGridView
    Friend WithEvents lblMyStudentsTeacherName As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblMyStudentsTotal As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblMyClassesCount As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tpOtherCategory As System.Windows.Forms.TabPage
    Friend WithEvents dgvOtherCategory As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Nothing until a table is assigned, so code reading its rows or columns first must check for
    ''' Nothing.
    ''' </summary>
    Dim dgvSpecialNeedsSyudents_DataSource As DataTable

    ''' <summary>
    ''' Both counters are declared in one Dim and both start at 0.
    ''' </summary>
    Dim LastRec As Integer = 0, LastRec_Teacher As Integer = 0
    Dim NextPage As Boolean = False

    Dim CurrRecord As Integer = 0
    Dim CurrRecord_Teacher As Integer = 0
    ''' <summary>
    ''' CurrPage starts at 1, while the record counters above start at 0.
    ''' </summary>
    Dim CurrPage As Integer = 1

    ''' <summary>
    ''' Starts as "" rather than Nothing, so Length and string methods work before any assignment.
    ''' </summary>
    Dim TeacherName_ForPrinting As String = ""

    Dim StaySameTeacher As Boolean = False

    ''' <summary>
    ''' Syndetiki and District also start as "" for the same reason.
    ''' </summary>
    Dim Syndetiki As String = ""
    Dim District As String = ""

    ''' <summary>
    ''' Unlike the strings above, this one has no initializer and stays Nothing until set, so
    ''' calling a String method on it earlier would throw NullReferenceException.
    ''' </summary>
    Dim destination_folder_path As String

End Class
