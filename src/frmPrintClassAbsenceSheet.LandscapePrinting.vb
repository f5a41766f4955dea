' Builds a landscape A4 print job for the absence sheet, shows the standard print dialog, and
' prints on OK or otherwise opens a print preview of the same document. Pages are drawn by
' PrintDocument2Landscape_PrintPage, and LastRec1 is set to 0 on BeginPrint, so each print or
' preview run starts with that shared field at zero.
Partial Public Class frmPrintClassAbsenceSheet
    Inherits System.Windows.Forms.Form

#Region "Printing"

    Public Sub PrintAbsenceLandscape()

        Dim PrintDocument1Landscape As New Drawing.Printing.PrintDocument()
        AddHandler PrintDocument1Landscape.PrintPage, AddressOf PrintDocument2Landscape_PrintPage
        ' BeginPrint fires at the start of every print run, including each render the preview
        ' dialog makes, so the reset repeats for each one.
        AddHandler PrintDocument1Landscape.BeginPrint, Sub(s, ev) LastRec1 = 0
        Dim PrintDialog1Landscape As New PrintDialog()
        PrintDocument1Landscape.DefaultPageSettings.Landscape = True
        Dim showPrintDialog As DialogResult

        ' Takes the first A4 entry the printer reports; if none exists, the printer's default
        ' paper size stays.
        For s = 0 To PrintDocument1Landscape.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If (PrintDocument1Landscape.DefaultPageSettings.PrinterSettings.PaperSizes.Item(s).Kind = Drawing.Printing.PaperKind.A4) Then
                'use the printer's A4 paper size if it is available
                PrintDocument1Landscape.DefaultPageSettings.PaperSize =
            PrintDocument1Landscape.DefaultPageSettings.PrinterSettings.PaperSizes.Item(s)
                Exit For
            End If
        Next

        ' Margins are in hundredths of an inch, so 54 gives about 0.54 inch at the sides and 50
        ' gives 0.5 inch at the top and bottom.
        PrintDocument1Landscape.DefaultPageSettings.Margins.Left = 54
        PrintDocument1Landscape.DefaultPageSettings.Margins.Right = 54
        PrintDocument1Landscape.DefaultPageSettings.Margins.Top = 50
        PrintDocument1Landscape.DefaultPageSettings.Margins.Bottom = 50

        PrintDialog1Landscape.Document = PrintDocument1Landscape
        showPrintDialog = PrintDialog1Landscape.ShowDialog()
        If (showPrintDialog = Windows.Forms.DialogResult.OK) Then
            'on OK - print
            PrintDocument1Landscape.Print()
        Else
            ' Cancel, or any result other than OK, opens a preview instead of doing nothing.
            Dim PrintPreviewDialog1Landscap As New PrintPreviewDialog()
            PrintPreviewDialog1Landscap.Document = PrintDocument1Landscape 'just incase we need to have a print preview.
            PrintPreviewDialog1Landscap.ShowDialog()
            PrintPreviewDialog1Landscap.Dispose()
        End If

    End Sub


#End Region


End Class
