' Handles the toolbar Print button by resetting shared print settings, then either warning that
' the student is unsaved or running the default print handler.
Imports Melvirel.AbsencesDataSet
Imports Melvirel.HelperModule
Imports Melvirel.HelperClasses


Partial Public Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

    Private Sub ToolStripFile_Print_Click(sender As Object, e As EventArgs) Handles ToolStripFile_Print.Click

        ' These values are reset before the check, so every toolbar print starts from them
        ' whichever branch runs.
        PrintAll_A = False
        PrintPrevYear = False
        prevID = -1

        If StudentID = -1 Then
            MessageBox.Show("Η εγγραφή δεν είναι αποθηκευμένη. Η εκτύπωση δεν μπορεί να προχωρήσει.",
                            "Ακύρωση Εκτύπωσης",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information,
                            MessageBoxDefaultButton.Button1)
        Else
            ' Nothing is passed for sender and e, so that handler must not rely on either
            ' argument.
            MnuFile_Print_Default_Click(Nothing, Nothing)
        End If
    End Sub
End Class
