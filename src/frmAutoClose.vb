Public Class frmAutoClose

    ''' <summary>
    ''' Seconds left before the dialog closes on its own with DialogResult.OK, which frmMain takes
    ''' as "close the program". Cancel keeps the session.
    ''' </summary>
    Public CountDownSeconds As Integer = 30

    Private Sub FrmAutoClose_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ShowCountDown()
        Timer1.Interval = 1000
        Timer1.Start()
    End Sub

    Private Sub ShowCountDown()
        lblCountDown.Text = "Το πρόγραμμα θα κλείσει σε " & CountDownSeconds & " δευτερόλεπτα."
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        CountDownSeconds -= 1
        If CountDownSeconds <= 0 Then
            Timer1.Stop()
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Else
            ShowCountDown()
        End If
    End Sub

    Private Sub FrmAutoClose_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Timer1.Stop()
    End Sub

End Class
