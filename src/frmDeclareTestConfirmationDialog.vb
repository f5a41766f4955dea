''' <summary>
''' Shows a confirmation dialog: the caller sets the six string properties, the Load handler plays
''' the asterisk sound and copies each into its matching label, and the Yes or No button sets
''' DialogResult for the caller to read.
''' </summary>
Public Class frmDeclareTestConfirmationDialog
    Public Property TmSynd As String
    Public Property tstSubject As String
    Public Property tstTestDatedt As String
    Public Property Period As String
    Public Property actWarned As String
    Public Property Warned As String

    Private Sub cmdYes_Click(sender As Object, e As EventArgs) Handles cmdYes.Click
        ' On a form opened with ShowDialog, setting DialogResult closes it and returns this value.
        Me.DialogResult = DialogResult.Yes
    End Sub

    Private Sub cmdNo_Click(sender As Object, e As EventArgs) Handles cmdNo.Click
        Me.DialogResult = DialogResult.No
    End Sub

    Private Sub frmDeclareTestConfirmationDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Media.SystemSounds.Asterisk.Play()

        ' Labels are filled only once, at load, so the properties must be set before the form is
        ' shown.
        Me.lblactWarned.Text = Me.actWarned
        Me.lblPeriod.text = Me.Period
        Me.lblTmSynd.Text = Me.TmSynd
        Me.lbltstSubject.Text = Me.tstSubject
        Me.lbltstTestDatedt.Text = Me.tstTestDatedt
        Me.lblWarned.Text = Me.Warned
    End Sub

End Class
