' Designer half of a Windows Forms window that holds three group boxes, each with a progress bar
' and labels, plus a text box, a background worker and a form-level flag. The constructor builds
' the controls through InitializeComponent, and Dispose releases the component container before
' the base form tears down its handles.
Imports System.Data.OleDb
Imports System.ComponentModel.ByteConverter
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.Text.Encoding
Imports System.Xml.XmlDocument
Imports System.Runtime.Serialization.Formatters.Binary

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSMS
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers bind to these controls with Handles clauses; each field stays
    ''' Nothing until InitializeComponent assigns it.
    ''' </summary>
    Friend WithEvents gbgtdigital As GroupBox
    Friend WithEvents ProgressBar4 As ProgressBar
    Friend WithEvents lblgtdigitalCredits As Label
    Friend WithEvents lblgtdigitalCost As Label
    Friend WithEvents Label28 As Label
    Friend WithEvents Label30 As Label
    Friend WithEvents Label33 As Label
    Friend WithEvents gbWebSMS As GroupBox
    Friend WithEvents ProgressBar5 As ProgressBar
    Friend WithEvents lblWebSMSCredits As Label
    Friend WithEvents lblWebSMSCost As Label
    Friend WithEvents Label25 As Label
    Friend WithEvents Label26 As Label
    Friend WithEvents Label27 As Label
    Friend WithEvents gbsendmesms As GroupBox
    Friend WithEvents ProgressBar6 As ProgressBar
    Friend WithEvents lblsendmesmsCreditsLogsForMessage As Label
    Friend WithEvents lblsendmesmsCreditsLogsForBatch As Label
    Friend WithEvents lblsendmesmsCredits As Label
    Friend WithEvents lblsendmesmsCost As Label
    Friend WithEvents Label32 As Label
    Friend WithEvents Label34 As Label
    Friend WithEvents Label35 As Label
    Friend WithEvents Label36 As Label
    Friend WithEvents Label37 As Label
    Friend WithEvents Label38 As Label
    Friend WithEvents Label39 As Label
    ''' <summary>
    ''' The worker raises its events through WithEvents, so handlers for it can also use Handles
    ''' clauses.
    ''' </summary>
    Friend WithEvents bwRefreshsendmesmsCredits As System.ComponentModel.BackgroundWorker
    Friend WithEvents txtAMs As TextBox
    Friend WithEvents Label21 As Label
    Friend WithEvents lblEnableSentSMSBYAM As Label

    Dim UpdateCounters As Boolean = False

    ''' <summary>
    ''' InitializeComponent must run first; any code touching the control fields before it would see
    ''' Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally guarantees the base form releases its window handle even if disposing the
        ' container throws.
        Try
            ' Managed components are released only on an explicit Dispose, not from the finalizer
            ' path, and only when a container exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
