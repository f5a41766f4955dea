Public Class frmSplash

    ''' <summary>
    ''' Callable from any thread. Off the UI thread it re-invokes itself there and blocks until
    ''' done.
    ''' </summary>
    Public Sub CloseForm()
        If InvokeRequired Then
            Invoke(New DelegateToCloseForm(AddressOf CloseForm))
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' End stops the whole program at once, not just the splash.
    ''' </summary>
    Private Sub lblCloseProgram_Click(sender As Object, e As EventArgs) Handles lblCloseProgram.Click
        End
    End Sub

    Delegate Sub DelegateToCloseForm()

    Sub UpdateStatusLabel(text As String)
        If Me.InvokeRequired Then
            ' Delegate the execution of the method to the UI thread
            Me.Invoke(New Action(Of String)(AddressOf UpdateStatusLabel), New Object() {text})
        Else
            ' We are on the UI thread, so update the label's text
            lblMessage.Text = text
        End If
    End Sub

End Class
