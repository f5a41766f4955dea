' Prints a room and date report from a button click: the click handler collects the selected
' rooms, dates and times, and calls the print routine only if rooms came back. That routine resets
' the shared report counters, attaches the page and begin-print handlers to one PrintDocument, and
' sets A4 portrait paper with fixed margins. It then prints if the dialog is confirmed and shows a
' preview otherwise.
Imports System.Drawing.Printing
Imports System.Data.SqlClient

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

#Region "Printing of Mikra Dialeimmata"
    Private Sub btnPrintMikraDialeimmataRoomCatalog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintMikraDialeimmataRoomCatalog.Click
        Dim stRooms() As String = Nothing
        Dim stDates1() As Date = Nothing
        Dim stTimesWithColon() As Date = Nothing
        Dim stTimes() As String = Nothing
        Me.GetSelectedRoomsDatesTimes(stRooms, stDates1, stTimesWithColon, stTimes, True, True)
        ' Only the room array is checked here; if it is still Nothing, no report is started.
        If Not IsNothing(stRooms) Then
            Me.PrintRoomDateProgramMikraDialeimmata()
        End If
    End Sub

    Public Sub PrintRoomDateProgramMikraDialeimmata()
        ' These form-level counters are reset before a new document is built, so each job starts
        ' at page 1 and the first record.
        PageNo = 1
        LastRec = 0
        stTeaching_All = ""
        LastRec2 = 0
        Dim objPrintDocument As New PrintDocument
        AddHandler objPrintDocument.PrintPage, AddressOf PrintDocumentRoomDateMikraDialeimmata_PrintPage
        ' Also reset at the start of each rendering, so printing from the preview starts again
        ' at the first page and record.
        AddHandler objPrintDocument.BeginPrint, AddressOf ResetReportCounters
        Dim objPrintDialog As New PrintDialog()
        Dim result As DialogResult
        'Set the printer's settings.
        objPrintDocument.DefaultPageSettings.Landscape = False
        ' The first A4 size the printer lists is used; if it lists none, the default paper size
        ' stays.
        For i = 0 To objPrintDocument.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If objPrintDocument.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = PaperKind.A4 Then
                objPrintDocument.DefaultPageSettings.PaperSize = objPrintDocument.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                Exit For
            End If
        Next
        ' Margins are in hundredths of an inch, so 54 is about 0.54 inch.
        objPrintDocument.DefaultPageSettings.Margins.Left = 54
        objPrintDocument.DefaultPageSettings.Margins.Right = 54
        objPrintDocument.DefaultPageSettings.Margins.Top = 50
        objPrintDocument.DefaultPageSettings.Margins.Bottom = 80
        objPrintDialog.Document = objPrintDocument
        'set the components dialog to the printer settings.
        'Display a print dialog for the user.
        result = objPrintDialog.ShowDialog
        ' Any result other than OK, including Cancel, opens a preview instead of printing.
        If result = DialogResult.OK Then
            objPrintDocument.Print()
        Else
            Dim objPrintPreviewDialog As New PrintPreviewDialog
            objPrintPreviewDialog.Document = objPrintDocument
            objPrintPreviewDialog.ShowDialog()
            objPrintPreviewDialog.Dispose()
        End If
    End Sub
#End Region
End Class
