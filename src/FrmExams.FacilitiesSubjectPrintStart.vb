' Sets up a landscape A4 print job whose pages are drawn by
' PrintDiefkolinseisperSubject_PrintPage, after resetting the paging counters that handler shares;
' confirming the print dialog prints, any other result opens a preview. Also holds a string
' comparer that puts numbered entries first.
Imports System.Data.OleDb
Imports System.Drawing.Printing

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    'Εύρος σελίδων
    Private Function CustomListOfDiefkolynseisSortComparer(ByVal x As String, ByVal y As String) As Integer
        ' Entries whose first space-separated token is numeric sort before all others; for example
        ' "10 a" against "9 b" compares Val values 10 and 9, so "9 b" comes first.
        Dim xIsNumber As Boolean = IsNumeric(x.Split(" "c)(0))
        Dim yIsNumber As Boolean = IsNumeric(y.Split(" "c)(0))
        If xIsNumber AndAlso yIsNumber Then
            Return Val(x).CompareTo(Val(y))
        ElseIf xIsNumber Then
            Return -1
        ElseIf yIsNumber Then
            Return 1
        End If
        ' Neither starts with a number, so ordinary culture-aware text order decides.
        Return String.Compare(x, y)
    End Function
    Public Sub PrintDiefkolinseisperSubject()

        ' These counters are shared with the page handler; page 1 and record 0 make output begin
        ' at the first record.
        PageNo = 1
        LastRec = 0
        LastRec2 = 0
        stTeaching_All = ""
        Dim printDoc As New PrintDocument
        AddHandler printDoc.PrintPage, AddressOf PrintDiefkolinseisperSubject_PrintPage
        ' Also reset at the start of each rendering, so printing from the preview starts again
        ' at the first page and record.
        AddHandler printDoc.BeginPrint, AddressOf ResetReportCounters
        Dim printDialog As New PrintDialog
        printDoc.DefaultPageSettings.Landscape = True


        Dim result As DialogResult
        Dim ppx As Integer

        ' Takes the first A4 size the printer lists; without one, the printer's default paper
        ' stays.
        For ppx = 0 To printDoc.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If printDoc.DefaultPageSettings.PrinterSettings.PaperSizes(ppx).Kind = PaperKind.A4 Then
                printDoc.DefaultPageSettings.PaperSize = printDoc.DefaultPageSettings.PrinterSettings.PaperSizes(ppx)
                Exit For
            End If
        Next

        ' Margins are in hundredths of an inch, so 54 is about half an inch.
        printDoc.DefaultPageSettings.Margins.Left = 54
        printDoc.DefaultPageSettings.Margins.Right = 54
        printDoc.DefaultPageSettings.Margins.Top = 50
        printDoc.DefaultPageSettings.Margins.Bottom = 50

        printDialog.Document = printDoc

        ' Cancelling does not abort; it shows a preview of the same document instead.
        result = printDialog.ShowDialog()
        If result = DialogResult.OK Then
            printDoc.Print()
        Else
            Dim ppvw As PrintPreviewDialog = New PrintPreviewDialog
            ppvw.Document = printDoc
            ppvw.ShowDialog()
            ppvw.Dispose()
        End If
    End Sub
End Class
