' Designer-generated half of a Windows Forms dialog. It declares the dialog's date pickers, radio
' buttons, check boxes, labels, buttons and menu items as fields, and it releases the form's
' component container when the form is disposed. Layout and event handling live in other parts of
' this partial class, which reach these controls through the fields.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmOffence_Assign
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring controls WithEvents lets methods elsewhere in the class bind to their events with
    ''' Handles clauses, and assigning a new control to such a field moves those bindings to it.
    ''' </summary>
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents rbWeekSubject As System.Windows.Forms.RadioButton
    Friend WithEvents rbWeekSynd As System.Windows.Forms.RadioButton
    Friend WithEvents rbWeekTeacher As System.Windows.Forms.RadioButton
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents chkSuspended_home As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents cmdSMSPreview As System.Windows.Forms.Button
    Friend WithEvents cmdPrintSecretary As System.Windows.Forms.Button
    Friend WithEvents msMainMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents ΕκτύπωσηToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ΕπιστολήςΜόνοΜεΤίτλοΠαραπτώματοςToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ΕπιστολήςΜεΕξέτασηΠαραπτώματοςToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkNonConsecutiveDays As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pt1DtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents pt1Cb As System.Windows.Forms.CheckBox
    Friend WithEvents pt2DtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents pt2DtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents pt2Cb As System.Windows.Forms.CheckBox
    Friend WithEvents lblDaysLeft As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblTotalDays As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents pt1DtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnSaveNonConsecutive As System.Windows.Forms.Button
    Friend WithEvents btnPrint_Offence As System.Windows.Forms.Button

    'class level variables

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form is still disposed even if disposing the component
        ' container throws.
        Try
            ' When disposing is False, the call comes from finalization, where other managed
            ' objects must not be touched. The Nothing check covers a form whose container was
            ' never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
