' Prepares an A4 portrait document with half-inch margins and lets the user pick a printer.
' Printing goes ahead if the dialog returns OK; any other result opens a preview of the same
' document instead. PageNo and LastRec are reset first, so each run starts over.
Imports Melvirel.modGlobal
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.DataVisualization.Charting
Partial Public Class frmClubs
    Inherits System.Windows.Forms.Form

    Private Sub PrintStudentCatalogues_Print()
        PageNo = 1
        LastRec = 0
        Dim Doc As New PrintDocument
        AddHandler Doc.PrintPage, AddressOf PrintStudentCatalogues_PrintPage

        Dim PrintDialog1 As New PrintDialog
        Doc.DefaultPageSettings.Landscape = False
        ' Picks the first A4 entry the printer lists; if there is none, the printer's default
        ' paper size stays.
        For I As Integer = 0 To Doc.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If (Doc.DefaultPageSettings.PrinterSettings.PaperSizes.Item(I).Kind = PaperKind.A4) Then
                Doc.DefaultPageSettings.PaperSize = Doc.DefaultPageSettings.PrinterSettings.PaperSizes.Item(I)
                Exit For
            End If
        Next
        ' Margins are in hundredths of an inch, so 50 is half an inch.
        Doc.DefaultPageSettings.Margins.Left = 50
        Doc.DefaultPageSettings.Margins.Right = 50
        Doc.DefaultPageSettings.Margins.Top = 50
        Doc.DefaultPageSettings.Margins.Bottom = 50

        PrintDialog1.Document = Doc

        Dim DR As DialogResult = PrintDialog1.ShowDialog()
        If DR = System.Windows.Forms.DialogResult.OK Then
            ' The dialog may switch printers, so A4 is looked up again in the chosen printer's
            ' list.
            For I As Integer = 0 To Doc.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
                If (Doc.DefaultPageSettings.PrinterSettings.PaperSizes.Item(I).Kind = PaperKind.A4) Then
                    Doc.DefaultPageSettings.PaperSize = Doc.DefaultPageSettings.PrinterSettings.PaperSizes.Item(I)
                    Exit For
                End If
            Next
            Doc.Print()
        Else
            ' Cancelling still shows a preview, rendered through the same page handler.
            Dim PrintPreviewDialog1 As New PrintPreviewDialog()
            PrintPreviewDialog1.Document = Doc
            PrintPreviewDialog1.ShowDialog()
            PrintPreviewDialog1.Dispose()
        End If

    End Sub
End Class
