' Declares the controls of a Windows Forms report window, along with a date field that is read
' once when the form is created. It also holds the constructor and the disposal override.
' Construction runs the field initializer first and then InitializeComponent, which populates the
' control fields. Disposal releases the component container and then lets the base form finish its
' own cleanup.
Imports System.ComponentModel
Imports Microsoft.Office.Interop
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmReport
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are declared WithEvents, any handler declared with a Handles clause on
    ''' them is attached automatically whenever the field is assigned, and detached when it is
    ''' reassigned.
    ''' </summary>
    Friend WithEvents dgvClasses As System.Windows.Forms.DataGridView
    Friend WithEvents dgvStudents As System.Windows.Forms.DataGridView
    Friend WithEvents dgvWeek As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblTotal As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblDelay As System.Windows.Forms.Label
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblStudent As System.Windows.Forms.Label
    Friend WithEvents lblNoData As System.Windows.Forms.Label
    Friend WithEvents lblClass As System.Windows.Forms.Label
    Friend WithEvents cmdPrev As System.Windows.Forms.Button
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents dtpTotals As System.Windows.Forms.DateTimePicker
    Friend WithEvents dgvTotals As System.Windows.Forms.DataGridView
    Friend WithEvents rbAbsent As System.Windows.Forms.RadioButton
    Friend WithEvents rbDelay As System.Windows.Forms.RadioButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblLoadingdgvTotals As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cmbToPeriod As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFromPeriod As System.Windows.Forms.ComboBox
    Friend WithEvents rbCountPerStudent As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblTotalsCount As System.Windows.Forms.Label
    Friend WithEvents lblTotalsmsg As System.Windows.Forms.Label
    Friend WithEvents gbWeek As System.Windows.Forms.GroupBox
    Friend WithEvents rbWeekSubject As System.Windows.Forms.RadioButton
    Friend WithEvents rbWeekSynd As System.Windows.Forms.RadioButton
    Friend WithEvents rbWeekTeacher As System.Windows.Forms.RadioButton
    Friend WithEvents rbIntermediate As System.Windows.Forms.RadioButton
    Friend WithEvents cmdCurrentWeek As System.Windows.Forms.Button
    ''' <summary>
    ''' A BackgroundWorker and a Timer sit among the visual controls; they are non-visual
    ''' components, so they have no on-screen position.
    ''' </summary>
    Friend WithEvents bwCopyTableAbsence As System.ComponentModel.BackgroundWorker
    Friend WithEvents tmrLoadAbsenceAndTotals As System.Windows.Forms.Timer
    Friend WithEvents chkShowAll As System.Windows.Forms.CheckBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents cmdExport2Excel As Button
    Friend WithEvents lblInstructions As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents PictureBox4 As PictureBox
    Friend WithEvents SMS As Button
    Friend WithEvents Label14 As Label
    Friend WithEvents PictureBox5 As PictureBox
    Friend WithEvents Label15 As Label
    Friend WithEvents PictureBox6 As PictureBox

    ''' <summary>
    ''' VB runs instance field initializers before the body of New. This date is therefore fetched
    ''' before InitializeComponent runs, once for each form instance. If the fetch throws, the form
    ''' is never constructed.
    ''' </summary>
    Private Selected_dt As Date = GetDateTimeFromSQLServer()

    ''' <summary>
    ''' InitializeComponent has to run here, because until it does every control field above is
    ''' still Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally guarantees that the base form's Dispose runs even if disposing the component
        ' container throws.
        Try
            ' The disposing flag is False on the finalizer path, so managed components are
            ' released only on an explicit Dispose. The container field can also be Nothing, which
            ' is why it is checked first.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Passing the same disposing flag lets the base Form apply the same managed versus
            ' unmanaged split to its own resources.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
