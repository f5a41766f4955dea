' Enforces limits on the punishment amount and prints offence records. Picking periods or days in
' one combo rebuilds the allowed amounts in another. PrintOffence requires a saved, unchanged
' offence or a prepared list of offence IDs, resets the paging counters and calls PrintAbsence.
' PrintAbsence sets up an A4 page with fixed margins and then prints or previews through the same
' page handler.
Imports System.Data.SqlClient
Imports System.Drawing.Printing


Partial Public Class Frmoffense
    Inherits System.Windows.Forms.Form

    Private Sub CbPun_PerDay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPun_PerDay.SelectedIndexChanged
        ' Index 0 is periods: the amount list is rebuilt as 1 to 16 and the typed amount is kept
        ' if it is in range.
        If cbPun_PerDay.SelectedIndex = 0 Then
            Dim no As Integer
            ' Val returns 0 for empty or non-numeric text, and 0 is never in the list, so it
            ' triggers the message. For example, "20" fails the check and is reset.
            no = Val(cbPun_No.Text)
            cbPun_No.Items.Clear()
            For i = 1 To 16
                cbPun_No.Items.Add(i)
            Next
            If cbPun_No.Items.Contains(no) Then
                cbPun_No.Text = no
            Else
                MsgBox("Το Melvirel επιτρέπει την επιβολή μέχρι και " & NoOfPer & " περιόδους αποβολή. Παρακαλώ διορθώστε.", vbCritical, "Εκτός Ορίων")
                cbPun_No.Text = NoOfPer
            End If
        End If

        If cbPun_PerDay.SelectedIndex = 1 Then
            Dim no As Integer
            no = Val(cbPun_No.Text)
            cbPun_No.Items.Clear()
            ' The day limit depends on the user's privilege level: level 2 allows 4 days, level 0
            ' allows 6, and any other level stays at 2.
            Dim nod As Integer = 2
            Dim up As Integer
            up = UserPrivilages()
            If up = 2 Then
                nod = 4
            End If
            If up = 0 Then
                nod = 6
            End If
            For i = 1 To nod
                cbPun_No.Items.Add(i)
            Next
            ' An empty amount defaults to the first item (1 day) instead of raising the
            ' out-of-range message.
            If no = 0 Then
                cbPun_No.SelectedIndex = 0
                no = Val(cbPun_No.Text)
            End If
            If cbPun_No.Items.Contains(no) Then
                cbPun_No.Text = no
            Else
                MsgBox("Το Melvirel επιτρέπει την επιβολή μέχρι και " & nod & " μέρες αποβολή. Παρακαλώ διορθώστε.", vbCritical, "Εκτός Ορίων")
                cbPun_No.Text = nod
            End If
        End If
    End Sub


    Private Sub CmdPrint_Click(sender As Object, e As EventArgs) Handles cmdPrint.Click
        PrintOffence()
    End Sub

    Public Sub PrintOffence()
        Me.Cursor = Cursors.WaitCursor
        ' Printing needs either a saved offence with no unsaved edits or a non-empty batch of IDs.
        If (OffenceID <> -1 And Not is_Dirty) Or (Not IsNothing(OffenceIDsToPrint) AndAlso OffenceIDsToPrint.Count > 0) Then
            ' A single-offence print is turned into a one-item batch so both cases run the same
            ' way.
            If IsNothing(OffenceIDsToPrint) Then
                OffenceIDsToPrint = New List(Of String)
                OffenceIDsToPrint.Add(OffenceID)
            End If
            ' Paging state is reset so each print run starts from page 1 with nothing carried
            ' over.
            OffenceDetailsHasMorePages = False
            OffenceDetailsPageNo = 1
            OffenceDetailsStringLength = 0
            OffencePunishmentHasMorePages = False
            OffencePunishmentPageNo = 1
            OffencePunishmentStringLength = 0
            PunishedStudentsSet = 0
            OffenceStudentsHasMorePages = False
            OffenceStudentsNo = 0
            OffenceStudentsPageNo = 1
            LastRecID = 0
            If Not IsNothing(StudentIDsToPrint) Then
                cbPun_Students.SelectedValue = StudentIDsToPrint.Item(0)
            End If
            PrintAbsence()
            ' The batch lists are cleared afterwards so the next call falls back to the current
            ' offence.
            OffenceIDsToPrint = Nothing
            StudentIDsToPrint = Nothing
        Else
            MsgBox("Υπάρχουν αλλαγές που δεν είναι αποθηκευμένες. Παρακαλώ επιλέξτε Προσωρινή Αποθήκευση ή Υποβολή και δοκιμάστε ξανά.", MsgBoxStyle.Information, "Αδυναμία Εκτύπωσης")
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Public Sub PrintAbsence()
        Dim doc As New System.Drawing.Printing.PrintDocument
        AddHandler doc.PrintPage, AddressOf PrintDocument2_PrintPage
        Dim printDialog1 As New PrintDialog()
        Dim DR As DialogResult
        ' A4 is chosen up front, if the printer offers it, so the dialog and the preview start on
        ' A4.
        For i = 0 To doc.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If doc.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = PaperKind.A4 Then
                doc.DefaultPageSettings.PaperSize = doc.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                Exit For
            End If
        Next
        ' Margins are in hundredths of an inch, so 50 gives half an inch on every side.
        doc.DefaultPageSettings.Margins.Left = 50
        doc.DefaultPageSettings.Margins.Right = 50
        doc.DefaultPageSettings.Margins.Top = 50
        doc.DefaultPageSettings.Margins.Bottom = 50
        printDialog1.Document = doc
        DR = printDialog1.ShowDialog

        If DR = DialogResult.OK Then
            ' A4 is matched again after the dialog because the user may have picked another
            ' printer.
            For i = 0 To doc.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
                If doc.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = PaperKind.A4 Then
                    doc.DefaultPageSettings.PaperSize = doc.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                    Exit For
                End If
            Next
            doc.Print()
        Else
            ' Cancelling the dialog opens a preview rather than skipping output.
            Dim ppvw As New PrintPreviewDialog
            ppvw.Document = doc
            ppvw.ShowDialog()
        End If
    End Sub

End Class
