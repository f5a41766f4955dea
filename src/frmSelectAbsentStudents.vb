' Declares a Windows form as designer-generated, with its controls, two background workers and
' private state fields. Disposal releases the component container only when called with disposing
' True, and always passes on to the base form's Dispose.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSelectAbsentStudents
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' With disposing False, the container is skipped and only the base class is called.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Sitting in Finally, the base Dispose still runs when disposing the container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event handlers for these controls bind to them through Handles clauses.
    ''' </summary>
    Friend WithEvents lblPeriod As System.Windows.Forms.Label
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblAbsentStudents As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lblPresentStudents As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblTotStudents As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmdExportToExcel As System.Windows.Forms.Button
    Friend WithEvents lnk_lblTmhmaSyndidaskalia As System.Windows.Forms.LinkLabel
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    ''' <summary>
    ''' Declaring the workers WithEvents lets their DoWork and completion events be handled the same
    ''' way as the control events.
    ''' </summary>
    Friend WithEvents bwSaveAbsents As System.ComponentModel.BackgroundWorker
    Friend WithEvents bwDeleteAbsents As System.ComponentModel.BackgroundWorker
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblSubject As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents llblAdd As System.Windows.Forms.LinkLabel
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents llblCovid As System.Windows.Forms.LinkLabel
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label20 As Label

    ''' <summary>
    ''' Class-level Dim fields are Private, and the Boolean flags start as False.
    ''' </summary>
    Dim is_Dirty As Boolean = False
    Dim AddTmSynd As Boolean = False
    ''' <summary>
    ''' This two-dimensional array stays Nothing until something assigns it, so reading it before
    ''' that fails.
    ''' </summary>
    Dim orario(,) As String
    Dim NoOfPer As Integer
    Dim Sub_ExoBD As String = "ΕΞΩ Β.Δ."
    ''' <summary>
    ''' PageNo starts at 1 and LastRec at 0.
    ''' </summary>
    Dim PageNo As Integer = 1
    Dim LastRec As Integer = 0

    ''' <summary>
    ''' Construction only calls InitializeComponent; any further setup has to follow that call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
