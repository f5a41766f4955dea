' Prints a class report. The print button resets a set of indexes and flags to their starting
' values, then builds a landscape A4 document whose pages are drawn by PrintDocument2_PrintPage.
' The user can print it, or on any dialog result other than OK see it in a preview.
Partial Public Class FrmDDK
    Inherits Form

#Region "Αρχικοποιήσεις Μεταβλητών"

#End Region


    Private Sub CmdPrint_Click(sender As Object, e As EventArgs) Handles cmdPrint.Click
        Cursor = Cursors.WaitCursor

        ' These are set to fixed start values before every run, whatever a previous run left in
        ' them.
        AllClassActivityCount = 1
        ClassToBePrintedIndx = 1
        PrintingClass = True
        PrintingStudents = False
        StudentToPrintIndx = 1
        Activity_MainNameIndx = 1
        Activity_SecondaryNameIndx = 1
        ActDetailIndx = 0

        PrintAbsence()
        Cursor = Cursors.Default
    End Sub
#Region "ΕΚΤΥΠΩΣΗ"


    Public Sub PrintAbsence()


        Dim PPrt As New Printing.PrintDocument
        AddHandler PPrt.PrintPage, AddressOf PrintDocument2_PrintPage
        Dim PrtDlg As New PrintDialog

        PPrt.DefaultPageSettings.Landscape = True
        Dim DES As Windows.Forms.DialogResult


        ' Picks the first A4 entry the default printer reports; if it reports none, the paper size
        ' stays unchanged.
        For counter As Integer = 0 To PPrt.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If PPrt.DefaultPageSettings.PrinterSettings.PaperSizes(counter).Kind = Printing.PaperKind.A4 Then
                PPrt.DefaultPageSettings.PaperSize = PPrt.DefaultPageSettings.PrinterSettings.PaperSizes(counter)
                Exit For
            End If
        Next


        ' Margins are in hundredths of an inch, so 50 gives half an inch on each side.
        PPrt.DefaultPageSettings.Margins.Left = 50
        PPrt.DefaultPageSettings.Margins.Right = 50
        PPrt.DefaultPageSettings.Margins.Top = 50
        PPrt.DefaultPageSettings.Margins.Bottom = 50


        PrtDlg.Document = PPrt
        DES = PrtDlg.ShowDialog()
        If DES = Windows.Forms.DialogResult.OK Then
            ' The search is repeated because the dialog may switch to another printer, whose own
            ' paper list must be searched again.
            For counter As Integer = 0 To PPrt.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
                If PPrt.DefaultPageSettings.PrinterSettings.PaperSizes(counter).Kind = Printing.PaperKind.A4 Then
                    PPrt.DefaultPageSettings.PaperSize = PPrt.DefaultPageSettings.PrinterSettings.PaperSizes(counter)
                    Exit For
                End If
            Next
            PPrt.Print()
        Else
            Dim PPrtV As New PrintPreviewDialog
            PPrtV.Document = PPrt
            PPrtV.ShowDialog()
            PPrtV.Dispose()
        End If
        PrtDlg.Dispose()
        PPrt.Dispose()

    End Sub


#End Region


End Class
