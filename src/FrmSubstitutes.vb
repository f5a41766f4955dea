' Defines a Windows Forms window whose child controls are declared here as WithEvents fields, so
' handlers elsewhere in the partial class can bind to their events with Handles clauses.
' Form-level fields alongside them hold shared state: a timetable array, period count, flags and
' paging counters that keep their values between event calls. The constructor runs
' InitializeComponent, and Dispose releases the component container before base cleanup.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSubstitutes
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' None of these declarations creates a control, so each field stays Nothing until something
    ''' assigns it, which is why the constructor must run InitializeComponent before any control is
    ''' touched.
    ''' </summary>
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents dgvP_R As System.Windows.Forms.DataGridView
    Friend WithEvents dgvDayProg As System.Windows.Forms.DataGridView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblTS As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblStCount As System.Windows.Forms.Label
    Friend WithEvents dgvCoChanges As System.Windows.Forms.DataGridView
    Friend WithEvents cmdAutoCreate As System.Windows.Forms.Button
    Friend WithEvents cmdClearRep As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblSumAbscent As System.Windows.Forms.Label
    Friend WithEvents cmdExportToExcel As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents dudMaxOut As System.Windows.Forms.DomainUpDown
    Friend WithEvents cmdEditTeachers As System.Windows.Forms.Button
    Friend WithEvents dgvPrint As System.Windows.Forms.DataGridView
    Friend WithEvents lblTeacherName As System.Windows.Forms.Label
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents mnuCell As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents rbTeachers As System.Windows.Forms.RadioButton
    Friend WithEvents rbClasses As System.Windows.Forms.RadioButton
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrint_StudentCatalogue As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrint_StudentCatalogue_AllPeriods As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrint_StudentCatalogue_Only7period As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdPrint2 As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents mnuPrint_StudentCatalogue_NoSubstitute As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnAbsLastPeriod As System.Windows.Forms.Button
    Friend WithEvents btnAbsenceReasons As System.Windows.Forms.Button
    Friend WithEvents dtmaxDateToViewSubstitutes As DateTimePicker
    Friend WithEvents Label9 As Label

    ''' <summary>
    ''' Fields declared with Dim at class level are Private to the form and live as long as the form
    ''' instance, so every event handler sees the same values.
    ''' </summary>
    Dim auto As Boolean
    Dim orario(,) As String
    Dim NoOfPer As Integer
    Dim hasoctaoro As Boolean = False
    Dim ExtraWords() As String = {" Αντί", " Παρουσίες"}
    Dim Sub_ExoBD As String = "ΕΞΩ Β.Δ."
    ''' <summary>
    ''' These start at False, 0 and 1 and keep their values across calls, so anything that reuses
    ''' them must set them back itself.
    ''' </summary>
    Dim NextPage As Boolean = False
    Dim CurrRecord As Integer = 0
    Dim CurrPage As Integer = 1


    ''' <summary>
    ''' Being fields rather than locals, these keep the row and column index between the event that
    ''' sets them and a later one that reads them.
    ''' </summary>
    Dim mnuColumnIndex As Integer
    Dim mnuRowIndex As Integer

    Dim AbTeacher As String
    Dim Print_Choice As Integer = 1

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even if disposing the container throws.
        Try
            ' The container can be Nothing, so it is checked first, and it is released only when
            ' disposing is True.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
