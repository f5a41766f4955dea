Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    Sub PrintDailyReport2()
        ' Form fields keep values between calls, so each report restarts at page 1.
        PageNo = 1
        LastRec = 0
        LastRec2 = 0
        LastRec3 = 0
        LastRec4 = 0
        AA2_Count = 0
        LastRoomRec = 0

        Dim dlgSettings As New PrintDialog
        Dim docToPrint As New System.Drawing.Printing.PrintDocument

        AddHandler docToPrint.PrintPage, AddressOf PrintDocumentDailyReport3_PrintPage
        ' Also reset at the start of each rendering, so printing from the preview starts again
        ' at the first page and record.
        AddHandler docToPrint.BeginPrint, AddressOf ResetReportCounters

        'Find the default A4 paper in printer paper sizes.
        For i As Integer = 0 To docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            ' Without an A4 entry the printer's default paper stays.
            If docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = System.Drawing.Printing.PaperKind.A4 Then
                docToPrint.DefaultPageSettings.PaperSize = docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                Exit For
            End If
        Next

        ' Margins are in hundredths of an inch: 54 is 0.54 in, about 13.7 mm.
        docToPrint.DefaultPageSettings.Margins.Left = 54
        docToPrint.DefaultPageSettings.Margins.Right = 54
        docToPrint.DefaultPageSettings.Margins.Top = 50
        docToPrint.DefaultPageSettings.Margins.Bottom = 40

        dlgSettings.Document = docToPrint

        Dim Decis7 As DialogResult = dlgSettings.ShowDialog()
        If Decis7 = Windows.Forms.DialogResult.OK Then
            docToPrint.Print()
        Else
            ' Cancelling still opens a preview of the same document.
            Dim PrintPreviewDialog1 As New PrintPreviewDialog With {.Document = docToPrint}
            PrintPreviewDialog1.ShowDialog()
            PrintPreviewDialog1.Dispose()
        End If
        dlgSettings.Dispose()
        docToPrint.Dispose()
    End Sub

    ''' <summary>
    ''' BeginPrint handler of the print jobs of this form: it zeroes the paging state they keep
    ''' between PrintPage calls (PageNo, LastRec to LastRec4, AA2_Count, LastRoomRec and the room
    ''' lists' stTeaching_All), so each rendering, the preview's or a print from it, starts at the
    ''' first page.
    ''' </summary>
    Private Sub ResetReportCounters(sender As Object, e As System.Drawing.Printing.PrintEventArgs)
        PageNo = 1 : LastRec = 0 : LastRec2 = 0 : LastRec3 = 0 : LastRec4 = 0 : AA2_Count = 0 : LastRoomRec = 0
        stTeaching_All = ""
    End Sub

End Class
