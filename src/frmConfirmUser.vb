Public Class frmConfirmUser

    ''' <summary>
    ''' The caller sets lblTitle's text, reads txtPassword after ShowDialog returns
    ''' DialogResult.Yes, and checks the password against tblUsers itself.
    ''' </summary>
    Public Sub New(teacherName As String)
        InitializeComponent()
        lblTeacherName.Text = teacherName
    End Sub

    Private Sub CmdConfirm_Click(sender As Object, e As EventArgs) Handles cmdConfirm.Click
        If txtPassword.Text = "" Then
            MsgBox("Πληκτρολογήστε τον κωδικό πρόσβασης.", MsgBoxStyle.Exclamation, "Κωδικός Πρόσβασης")
            txtPassword.Focus()
            Exit Sub
        End If
        Me.DialogResult = DialogResult.Yes
        Me.Close()
    End Sub

End Class
