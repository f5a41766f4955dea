' Reacts to choices on the student registration form. The mother's refugee inputs are enabled only
' while the combo reads "ΝΑΙ". Printing the registration card needs a saved record, meaning
' StudentID is not -1. The "no email" box and the two parent email boxes exclude each other.
Partial Public Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

    Private Sub CbMotherRefugee_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbMotherRefugee.SelectedIndexChanged
        If cbMotherRefugee.Text = "ΝΑΙ" Then
            txtMotherRefugee_From.Enabled = True
            txtMotherRefugee_ID.Enabled = True
        Else
            ' Any other choice, blank included, disables the inputs and empties them, so no
            ' earlier entry is left behind.
            txtMotherRefugee_From.Enabled = False
            txtMotherRefugee_From.Text = ""
            txtMotherRefugee_ID.Enabled = False
            txtMotherRefugee_ID.Text = ""
        End If
    End Sub
    Private Sub MnuFile_PrintOnlyReg_Click(sender As Object, e As EventArgs) Handles mnuFile_PrintOnlyReg.Click
        ' The print flags and prevID are reset before each print, so nothing carries over from a
        ' previous one.
        PrintAll_A = False
        PrintPrevYear = False
        prevID = -1

        If StudentID <> -1 Then
            Clicked_PrintCard2018(5)
        Else
            MessageBox.Show("Η εγγραφή δεν είναι αποθηκευμένη. Η εκτύπωση δεν μπορεί να προχωρήσει.", "Ακύρωση Εκτύπωσης", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End If
    End Sub

    Private Sub ChkEmail_CheckedChanged(sender As Object, e As EventArgs) Handles chkEmailFather.CheckedChanged, chkEmailMother.CheckedChanged, chkNoEmail.CheckedChanged
        ' Relies on the controls' Name values matching these literals; a renamed control falls
        ' through silently.
        Select Case sender.Name
            Case "chkEmailFather"
                If chkEmailFather.Checked Then
                    chkNoEmail.Checked = False
                End If
            Case "chkEmailMother"
                If chkEmailMother.Checked Then
                    chkNoEmail.Checked = False
                End If
            Case "chkNoEmail"
                ' Unchecking the parent boxes fires this handler again, but those cases act only
                ' on Checked = True, so the calls do not loop.
                If chkNoEmail.Checked Then
                    chkEmailMother.Checked = False
                    chkEmailFather.Checked = False
                End If
        End Select
    End Sub
End Class
