' Prints absences only when no period's absence grid holds more than 75 rows.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.FileIO

Partial Public Class FrmAbsence
    Inherits System.Windows.Forms.Form

    Private Sub CmdPrint_Click(sender As Object, e As EventArgs) Handles cmdPrint.Click
        Me.Cursor = Cursors.WaitCursor
        Dim i As Integer
        ' Each grid from Datagridview1 to DatagridviewNoOfPer must exist on the form, since a
        ' missing one leaves nothing to read RowCount from.
        For i = 1 To NoOfPer
            If (DirectCast(Me.Controls("Datagridview" & i), DataGridView).RowCount > 75) Then
                MsgBox("Υπάρχουν πολλοί απόντες και η εκτύπωση δεν μπορεί να προχωρήσει", MsgBoxStyle.OkOnly, "Αδυναμία Εκτύπωσης")
                ' The cursor is restored here because returning skips the reset after printing.
                Me.Cursor = Cursors.Default
                Return
            End If

        Next
        PrintAbsence()
        Me.Cursor = Cursors.Default
    End Sub
End Class
