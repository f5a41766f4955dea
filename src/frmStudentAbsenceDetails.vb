' Windows Forms screen for one student's absence details, built from designer-declared labels,
' buttons, date pickers, a subject combo box, a grid and a picture box, plus two pieces of
' instance state: an absence-category abbreviation table and two paging counters. The constructor
' builds the controls through InitializeComponent, and Dispose releases the designer's component
' container before the base form cleans up.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmStudentAbsenceDetails
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control is declared WithEvents, so any handler in this class that names it in a Handles
    ''' clause is attached when the field is assigned.
    ''' </summary>
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblAM As System.Windows.Forms.Label
    Friend WithEvents lblLastName As System.Windows.Forms.Label
    Friend WithEvents lblFirstName As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblClass As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblTeacherName As System.Windows.Forms.Label
    Friend WithEvents lblID As System.Windows.Forms.Label
    Friend WithEvents cmdClose As Button
    Friend WithEvents cmdExportToExcel As Button
    Friend WithEvents DataGridView2 As DataGridView
    Friend WithEvents chkCurrentTeacherOnly As CheckBox
    Friend WithEvents lblNoData As Label
    Friend WithEvents chkShowTotalAbsents As CheckBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents lbltotAbs As Label
    Friend WithEvents lblTotDel As Label
    Friend WithEvents lblUnc As Label
    Friend WithEvents cmdPrint As Button
    Friend WithEvents cbSubject As ComboBox
    Friend WithEvents cmdCurr As Button
    Friend WithEvents cmdNext As Button
    Friend WithEvents cmdPrev As Button
    Friend WithEvents rbDates As RadioButton
    Friend WithEvents rbWeek As RadioButton
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents dtpTo As DateTimePicker
    Friend WithEvents dtpFrom As DateTimePicker
    Friend WithEvents cmdSendSMS As Button
    Friend WithEvents pbStudentImage As PictureBox
    Friend WithEvents lblDelay2CountTitle As Label
    Friend WithEvents lblDelay2Count As Label
    Friend WithEvents lblUnjustified As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents lblJustified As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents lblNotClassified As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents lblJustifyDoctor As Label
    Friend WithEvents lblJustifyParent As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents lblExpelled As Label
    Friend WithEvents Label14 As Label

    ''' <summary>
    ''' The From initializer calls Add for each pair, so a repeated key would throw while the form
    ''' is being constructed. A blank category shares the abbreviation of the entry after it.
    ''' Because the field is typed Object, lookups on it are late-bound.
    ''' </summary>
    Private Characterism As Object = New Dictionary(Of String, String) From {
            {"", "Αχ"},
            {"Αχαρακτήριστη", "Αχ"},
            {"Αδικαιολόγητη", "Αδ"},
            {"Αποβολή", "Απ"},
            {"Δικαιολογημένη Ιατρού", "ΔΙ"},
            {"Δικαιολογημένη Γονέα/Κηδεμόνα", "ΔΓ"}
        }

    ''' <summary>
    ''' Per-instance counters that start at 1 and 0 and last as long as this form.
    ''' </summary>
    Private PageNo As Integer = 1
    Private LastRec As Integer = 0

    ''' <summary>
    ''' Field initializers run before this body, so the table and counters already exist when the
    ''' controls are created.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even if disposing the components throws.
        Try
            ' When disposing is False, the call comes from finalization, and the managed
            ' components are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
