' Prints each selected student as a diploma page followed by one or more record pages, and holds
' menu handlers that open the approval and search forms as modal dialogs. The print handler runs
' once per page and keeps its progress in form-level state: PageToPrint, StudentToPrintIndx,
' PrintingDiplomaOrAnalytikh and ActivityToPrintIndx. For that reason these fields must be reset
' before each new print job starts.
Partial Public Class FrmDDK
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Each call finds the student at StudentToPrintIndx and emits one page. In mode 1 it prints
    ''' the diploma; in mode 2 it prints a record page and returns to mode 1 once
    ''' ActivityToPrintIndx is 0. For two students starting from zero, the pages are: diploma 0,
    ''' record 0, diploma 1, record 1.
    ''' </summary>
    Public Sub PrintDocument6_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) 'Εκτύπωση 

        '----------------------------------------Printing Parameters-----------------------------------
        Dim CurX As Single = e.MarginBounds.Left
        Dim ArialFontSizeUsed As Integer = 12
        Dim Arial As String = "Arial"
        Dim RegularFont As FontStyle = FontStyle.Regular
        Dim BoldFont As FontStyle = FontStyle.Bold
        Dim BoldUnderlineFont As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim CurY As Single = e.MarginBounds.Top
        Dim LinesPerPage As Integer = 0
        'Define the fonts:
        Dim Ar10 As New Font(Arial, 10, RegularFont)
        Dim Ar11 As New Font(Arial, 11, RegularFont)
        Dim Ar12 As New Font(Arial, 12, RegularFont)
        Dim Ar12B As New Font(Arial, 12, BoldFont)
        Dim Ar14B As New Font(Arial, 14, BoldFont)
        Dim Ar14BU As New Font(Arial, 14, BoldFont Or BoldUnderlineFont)
        Dim Ar12BU As New Font(Arial, 12, BoldFont Or BoldUnderlineFont)
        Dim Ar08BU As New Font(Arial, ArialFontSizeUsed, BoldUnderlineFont)
        Dim Ar13 As New Font(Arial, 13, FontStyle.Regular)
        Dim Ar14 As New Font(Arial, 14, FontStyle.Regular)
        Dim Ar16 As New Font(Arial, 16, FontStyle.Regular)
        Dim Ar16B As New Font(Arial, 16, FontStyle.Bold)
        Dim Ar18 As New Font(Arial, 18, FontStyle.Regular)
        Dim Ar18B As New Font(Arial, 18, FontStyle.Bold)
        Dim Ar20B As New Font(Arial, 20, FontStyle.Bold)
        Dim Ar22 As New Font(Arial, 22, FontStyle.Regular)
        Dim Ar22B As New Font(Arial, 22, FontStyle.Bold)
        Dim Ar26B As New Font(Arial, 26, FontStyle.Bold)
        Dim Ar36 As New Font(Arial, 36, FontStyle.Regular)
        'Pens
        Dim PenSolid As New Pen(Color.Black) With {.DashStyle = Drawing2D.DashStyle.Solid}
        ' LineLimit shows only whole lines, and EllipsisWord trims overflowing text at a word
        ' boundary.
        Dim CA As New StringFormat(StringFormatFlags.LineLimit) With {.Trimming = StringTrimming.EllipsisWord}
        ' Brushes.Black is a shared stock brush, so it is left out of DisposeAll.
        Dim BlackBrush As Brush = Brushes.Black
        Try
        '-----------------------------------------------------------------------------------------
        'PrintingDiplomaOrAnalytikh == 1 --> Print Diploma
        'PrintingDiplomaOrAnalytikh == 2 --> Print Analytikh
        Dim CurrPageIndx As Integer = 0
        ' The page counter is 1-based, so the first page of the job is odd.
        PageToPrint += 1
        'TELOS PARAMETRWN-------------------------------------------------------------
        For Each j As Integer In ListOfStudentsToPrint
            If StudentToPrintIndx <= CurrPageIndx Then
                CurrPageIndx += 1
                If PrintingDiplomaOrAnalytikh = 1 Then
                    ' A diploma is printed only on an odd page. If a record ran to an odd number
                    ' of pages, the next call lands on an even page and emits a blank page
                    ' instead.
                    If PageToPrint Mod 2 = 1 Then
                        PrintStudentDiploma(e, j)
                        e.HasMorePages = True
                        PrintingDiplomaOrAnalytikh = 2
                        Exit Sub
                    Else
                        e.HasMorePages = True
                        Exit Sub
                    End If
                Else
                    ' The running CurrPageIndx, which is the student's 1-based position in the
                    ' list, is passed along.
                    PrintStudentAnalytikh(e, j, CurrPageIndx)
                    If ActivityToPrintIndx = 0 Then
                        PrintingDiplomaOrAnalytikh = 1
                    End If
                    ' The job ends when the last student's record page returns here, because
                    ' HasMorePages is then left unset.
                    If CurrPageIndx < ListOfStudentsToPrint.Length Then
                        If ActivityToPrintIndx = 0 Then
                            StudentToPrintIndx = CurrPageIndx
                        End If
                        e.HasMorePages = True
                        Exit Sub
                    End If

                End If
            Else
                ' Students before StudentToPrintIndx are only counted, so CurrPageIndx keeps
                ' matching each student's position.
                CurrPageIndx += 1
            End If
        Next
        Finally
            DisposeAll(Ar10, Ar11, Ar12, Ar12B, Ar14B, Ar14BU, Ar12BU, Ar08BU, Ar13, Ar14, Ar16, Ar16B, Ar18, Ar18B, Ar20B, Ar22, Ar22B, Ar26B, Ar36, PenSolid, CA)
        End Try
    End Sub

    Private Sub mnuApprove_Disapprove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuApprove_Disapprove.Click
        ' ShowDialog blocks until the form closes, so Dispose runs only afterwards.
        With frmActivities_Approve
            .ShowDialog()
            .Dispose()
        End With
    End Sub

    ''' <summary>
    ''' This follows the same modal show-then-dispose pattern as the approval menu.
    ''' </summary>
    Private Sub mnuSearch_Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSearch_Search.Click
        With frmDDK_Search
            .ShowDialog()
            .Dispose()
        End With

    End Sub
#Region "Global variables"
#End Region
End Class
