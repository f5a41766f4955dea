' Lets the user pick one class or one synd group, or all of either, and print a photo catalogue of
' its students: a header with school name and year, a title, then photo cards in rows of nine.
' Load fills the two combo boxes from in-memory tables. cmdPrint_Click either passes the chosen
' names to PrintStudentCatalogue or, while PrintCatalogue is -1, runs PrintAbsence. PrintAbsence
' sets up a landscape document and prints once per selected group. Its PrintPage handler redraws
' the header on every page and resumes from iNextStudent, which BeginPrint resets to 0 for each
' job; the handler reads the group from the combo box text, so that text must be set before each
' Print call.
Option Explicit On

Imports System.IO

Public Class frmPrintClassPhotoCatalog

    ''' <summary>
    ''' Minus one makes the print button run PrintAbsence and leaves the default window title; any
    ''' other value routes printing through PrintStudentCatalogue.
    ''' </summary>
    Public PrintCatalogue As Integer = -1

    ' Index of the first student on the page being printed.
    Private iNextStudent As Integer = 0

    ''' <summary>
    ''' The string argument is converted implicitly to Integer, so it must hold a number such as
    ''' "-1" or the assignment throws.
    ''' </summary>
    Public Sub New(ByVal _PrintCatalogue As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        PrintCatalogue = _PrintCatalogue

    End Sub

    ''' <summary>
    ''' Builds the list of group names from the combo box text or, with the matching print-all box
    ''' ticked, from every row of the bound DataTable, reading column "Class" for classes and
    ''' "Choice" for synd groups.
    ''' </summary>
    Private Sub cmdPrint_Click(sender As Object, e As EventArgs) Handles cmdPrint.Click

        Cursor = Cursors.WaitCursor

        If PrintCatalogue <> -1 Then
            Dim Classes As New List(Of String)

            If rbClass.Checked Then
                If chkPrintAllClass.Checked Then
                    Dim dtClasses As DataTable = cbClass.DataSource
                    For Each dr As DataRow In dtClasses.Rows
                        Classes.Add(dr("Class"))
                    Next
                Else
                    Classes.Add(cbClass.Text)
                End If
            End If

            If rbSynd.Checked Then
                If chkPrintAllSynd.Checked Then
                    Dim dtSynd As DataTable = cbSynd.DataSource
                    For Each dr As DataRow In dtSynd.Rows
                        Classes.Add(dr("Choice"))
                    Next
                Else
                    Classes.Add(cbSynd.Text)
                End If
            End If

            PrintStudentCatalogue(Classes)
        Else
            ' This path ignores the list and reads the radio buttons and combo boxes itself.
            PrintAbsence()
        End If

        Cursor = Cursors.Default

    End Sub

    Sub PrintAbsence()

        Dim PrintDocument2 As New Printing.PrintDocument
        AddHandler PrintDocument2.PrintPage, AddressOf PrintDocument2_PrintPage
        ' Every Print call, including those the preview makes to render its pages, starts a new
        ' job, so this reset makes each job begin at the first student instead of where the last
        ' job stopped.
        AddHandler PrintDocument2.BeginPrint, Sub(s As Object, ev As Printing.PrintEventArgs) iNextStudent = 0
        Dim PrintDialog2 As New PrintDialog
        ' Orientation is set before the paper search; if the printer lists no A4 size, its default
        ' paper stays.
        PrintDocument2.DefaultPageSettings.Landscape = True

        For i As Integer = 0 To PrintDocument2.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If PrintDocument2.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = Printing.PaperKind.A4 Then
                PrintDocument2.DefaultPageSettings.PaperSize = PrintDocument2.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                Exit For
            End If
        Next

        ' Margins are in hundredths of an inch: 0.54 inch at the sides and half an inch at top and
        ' bottom.
        PrintDocument2.DefaultPageSettings.Margins.Left = 54
        PrintDocument2.DefaultPageSettings.Margins.Right = 54
        PrintDocument2.DefaultPageSettings.Margins.Top = 50
        PrintDocument2.DefaultPageSettings.Margins.Bottom = 50
        PrintDialog2.Document = PrintDocument2
        Dim Result As DialogResult

        Result = PrintDialog2.ShowDialog()
        If Result = DialogResult.OK Then

            ' The page handler reads cbClass.Text or cbSynd.Text, so selecting each index before
            ' Print makes every job print a different group; setting SelectedIndex in code works
            ' even while the combo box is disabled.
            If rbClass.Checked And chkPrintAllClass.Checked Then
                For i = 0 To cbClass.Items.Count - 1
                    cbClass.SelectedIndex = i
                    PrintDocument2.Print()
                Next
            ElseIf rbSynd.Checked And chkPrintAllSynd.Checked Then
                For i = 0 To cbSynd.Items.Count - 1
                    cbSynd.SelectedIndex = i
                    PrintDocument2.Print()
                Next
            Else
                PrintDocument2.Print()
            End If

        Else
            ' Any dialog result other than OK opens a preview of the currently selected group
            ' instead of printing.
            Dim PrintPreviewDialog1 As New PrintPreviewDialog
            PrintPreviewDialog1.Document = PrintDocument2
            PrintPreviewDialog1.ShowDialog()
            PrintPreviewDialog1.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Draws the catalogue, continuing on further pages through HasMorePages when the rows do
    ''' not fit on one page.
    ''' </summary>
    Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs)

        Dim myFontName As String = "Arial"
        Dim myFontSize As Single = 12
        Dim myFontStyle As FontStyle = FontStyle.Regular
        Dim myFontStyle_Bold As FontStyle = FontStyle.Bold
        Dim myFontStyle_Bold_Underline As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim X As Single = e.MarginBounds.Left
        Dim Y As Single = e.MarginBounds.Top
        Dim DisplayRectangle As RectangleF

        'Ορισμός ύψους κελιού
        Dim ImgHeight As Single = 0
        'Ορισμός πινάκων
        Dim dt As DataTable

        Dim f10 As New Font(myFontName, 10, myFontStyle)
        Dim f12 As New Font(myFontName, 12, myFontStyle)
        Dim f12b As New Font(myFontName, 12, myFontStyle_Bold)
        Dim f14b As New Font(myFontName, 14, myFontStyle_Bold)
        Dim f14bu As New Font(myFontName, 14, myFontStyle_Bold_Underline)
        Dim fsize As New Font(myFontName, myFontSize, myFontStyle_Bold_Underline)

        ' LineLimit draws only lines that fit whole in the rectangle, and EllipsisWord cuts longer
        ' text at a word with an ellipsis, so long names stay inside their 16-unit line.
        Dim sf As New StringFormat(StringFormatFlags.LineLimit)
        sf.Trimming = StringTrimming.EllipsisWord

        ' Brushes.Black is a shared brush, so it is not among the objects disposed later.
        Dim brush As Brush = Brushes.Black

        ' Each settings row becomes a table row, but only row 0 is printed.
        Dim SchoolInfoQuery = From Settings In Settings_
                          Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear")

        dt = New DataTable
        dt.Columns.Add("SchoolName", Type.GetType("System.String"))
        dt.Columns.Add("SchoolYear", Type.GetType("System.String"))
        For Each rowItem In SchoolInfoQuery
            Dim myRow As DataRow = dt.NewRow
            myRow("SchoolName") = rowItem.SchoolName
            myRow("SchoolYear") = rowItem.SchoolYear
            dt.Rows.Add(myRow)
        Next rowItem

        '-----------Ξεκινάει η εκτύπωση-------------
        If dt.Rows.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf &
               "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            DisposeAll(f10, f12, f12b, f14b, f14bu, fsize, sf)
            Exit Sub
        End If

        'Ξεκινάει η εκτύπωση
        'Τίτλος πρώτη γραμμή.
        X = e.MarginBounds.Left
        sf.Alignment = StringAlignment.Near
        ' The school name goes left-aligned in the left half of the margin width and the year
        ' right-aligned in the right half, both 22 units high.
        DisplayRectangle = New RectangleF(X, Y, e.MarginBounds.Width / 2, 22)
        e.Graphics.DrawString(dt.Rows(0).Item("SchoolName"), f10, brush, DisplayRectangle, sf)
        X += DisplayRectangle.Width
        sf.Alignment = StringAlignment.Far
        DisplayRectangle = New RectangleF(X, Y, e.MarginBounds.Width / 2, 22)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & dt.Rows(0).Item("SchoolYear"), f10, brush, DisplayRectangle, sf)
        X += DisplayRectangle.Width
        Y += DisplayRectangle.Height

        'Τίτλος δεύτερη γραμμή.
        Dim sTitlos As String = "Φωτογραφικός Κατάλογος "
        If rbClass.Checked Then
            sTitlos &= "Τμήματος " & cbClass.Text
        Else
            sTitlos &= "Συνδιδασκαλίας " & cbSynd.Text
        End If

        X = e.MarginBounds.Left
        sf.Alignment = StringAlignment.Center
        DisplayRectangle = New RectangleF(X, Y, e.MarginBounds.Width, 22)
        e.Graphics.DrawString(sTitlos, f14bu, brush, DisplayRectangle, sf)
        X += DisplayRectangle.Width
        Y += DisplayRectangle.Height
        ' Adds a 22-unit gap below the title; with a top margin of 50 the first row of cards
        ' starts at Y = 116.
        Y += 22

        Dim q As String
        If rbClass.Checked Then
            ' Single quotes in the name are doubled so it stays one SQL string literal.
            q = "SELECT StudentID, AM, LastName, FirstName, Class, Photo" _
                & " FROM Students" _
                & " WHERE Class='" & cbClass.Text.Replace("'", "''") & "' ORDER BY LastName, FirstName, AM"
        Else
            ' Students are matched through their StudentChoices rows with that Choice, with no
            ' filter on Class.
            q = "SELECT StudentID, AM, LastName, FirstName, Class, Photo" _
                & " FROM Students" _
                & " WHERE StudentID IN (SELECT StudentID FROM StudentChoices WHERE Choice='" & cbSynd.Text.Replace("'", "''") & "')" _
                & " ORDER BY LastName, FirstName, AM"
        End If

        dt = RunSqlAccessR(q, -10, 0)

        ' Photo box of 96 by 128 units; the text lines under it are 116 wide and 16 high, which
        ' fits the column step of about 117.9 on A4 landscape (1061 / 9).
        Dim iWidth As Integer = 96
        Dim iHeight As Integer = 128
        Dim iY As Integer
        X = e.MarginBounds.Left
        sf.Alignment = StringAlignment.Near

        For Each dr2 As DataRow In dt.Rows
            ' Rows before iNextStudent were drawn on earlier pages; iNextStudent is always a
            ' multiple of nine because it is set only where a row starts.
            If dt.Rows.IndexOf(dr2) < iNextStudent Then Continue For

            ' A new row starts at every ninth student except the first one on the page, which
            ' stays under the title. iY is then the bottom of the previous row and iY - Y its
            ' height, so the test asks whether a row of that height, after a 42.5-unit gap (20 *
            ' 17 / 8), would pass the bottom margin. On A4 landscape, bottom 777, class mode: rows
            ' span 116–292, about 334–510 and 552–728; at index 27, 728 + 42.5 + 176 > 777, so
            ' each page holds 27 students.
            If dt.Rows.IndexOf(dr2) Mod 9 = 0 And dt.Rows.IndexOf(dr2) <> iNextStudent Then
                If iY + 20 * 17 / 8 + (iY - Y) > e.MarginBounds.Bottom Then
                    ' The next PrintPage call resumes at this student.
                    iNextStudent = dt.Rows.IndexOf(dr2)
                    e.HasMorePages = True
                    Exit For
                End If
                Y = iY + 20 * 17 / 8
                X = e.MarginBounds.Left
            End If

            DisplayRectangle = New RectangleF(X, Y, iWidth, iHeight)
            ' A row with no photo gets an empty frame of the same size, so the text lines still
            ' line up with the other cards.
            If Not IsDBNull(dr2("Photo")) Then
                Dim rowData() As Byte = DirectCast(dr2("Photo"), Byte())
                If Not rowData Is Nothing Then
                    Using memoryStream As MemoryStream = New System.IO.MemoryStream(rowData, 0, rowData.Length)
                        memoryStream.Write(rowData, 0, rowData.Length)

                        ' The image is stretched into the 96 by 128 rectangle whatever its own
                        ' aspect ratio.
                        Using img As Image = Image.FromStream(memoryStream, True)
                            e.Graphics.DrawImage(img, DisplayRectangle)
                        End Using

                        ' iY follows the bottom of the card; it is an Integer, so fractional Y
                        ' values are rounded here.
                        iY = Y + DisplayRectangle.Height
                        Dim iHeight2 As Integer = 16
                        DisplayRectangle = New RectangleF(X, iY, iWidth + 20, iHeight2)
                        e.Graphics.DrawString(dr2("AM"), f10, brush, DisplayRectangle, sf)
                        iY += DisplayRectangle.Height
                        DisplayRectangle = New RectangleF(X, iY, iWidth + 20, iHeight2)
                        e.Graphics.DrawString(dr2("LastName"), f10, brush, DisplayRectangle, sf)
                        iY += DisplayRectangle.Height
                        DisplayRectangle = New RectangleF(X, iY, iWidth + 20, iHeight2)
                        e.Graphics.DrawString(dr2("FirstName"), f10, brush, DisplayRectangle, sf)
                        iY += DisplayRectangle.Height
                        ' The class line is drawn only in synd mode, because that query mixes
                        ' students of any class.
                        If rbSynd.Checked Then
                            DisplayRectangle = New RectangleF(X, iY, iWidth + 20, iHeight2)
                            e.Graphics.DrawString(dr2("Class"), f10, brush, DisplayRectangle, sf)
                            iY += DisplayRectangle.Height
                        End If
                    End Using
                End If
            Else
                e.Graphics.DrawRectangle(Pens.Black, X, Y, DisplayRectangle.Width, DisplayRectangle.Height)
                iY = Y + DisplayRectangle.Height
                Dim iHeight2 As Integer = 16
                DisplayRectangle = New RectangleF(X, iY, iWidth + 20, iHeight2)
                e.Graphics.DrawString(dr2("AM"), f10, brush, DisplayRectangle, sf)
                iY += DisplayRectangle.Height
                DisplayRectangle = New RectangleF(X, iY, iWidth + 20, iHeight2)
                e.Graphics.DrawString(dr2("LastName"), f10, brush, DisplayRectangle, sf)
                iY += DisplayRectangle.Height
                DisplayRectangle = New RectangleF(X, iY, iWidth + 20, iHeight2)
                e.Graphics.DrawString(dr2("FirstName"), f10, brush, DisplayRectangle, sf)
                iY += DisplayRectangle.Height
                If rbSynd.Checked Then
                    DisplayRectangle = New RectangleF(X, iY, iWidth + 20, iHeight2)
                    e.Graphics.DrawString(dr2("Class"), f10, brush, DisplayRectangle, sf)
                    iY += DisplayRectangle.Height
                End If
            End If
            ' Nine columns share the margin width, so every card of a row stays on the page.
            X += e.MarginBounds.Width / 9

        Next dr2

        ' Also reached when the loop exits for a new page, so the fonts and format are released
        ' after every page.
        DisposeAll(f10, f12, f12b, f14b, f14bu, fsize, sf)

    End Sub

    Private Sub chkPrintAllClass_CheckedChanged(sender As Object, e As EventArgs) Handles chkPrintAllClass.CheckedChanged
        ' PrintAbsence honours each of these boxes only when its radio button is selected.
        cbClass.Enabled = Not chkPrintAllClass.Checked
    End Sub

    Private Sub chkPrintAllSynd_CheckedChanged(sender As Object, e As EventArgs) Handles chkPrintAllSynd.CheckedChanged
        cbSynd.Enabled = Not chkPrintAllSynd.Checked
    End Sub


    Private Sub rbClass_CheckedChanged(sender As Object, e As EventArgs) Handles rbClass.CheckedChanged
        ' The class controls are usable only while their radio button is checked; rbSynd does the
        ' same for GroupSynd.
        GroupClass.Enabled = rbClass.Checked
    End Sub

    Private Sub rbSynd_CheckedChanged(sender As Object, e As EventArgs) Handles rbSynd.CheckedChanged
        GroupSynd.Enabled = rbSynd.Checked
    End Sub

    Private Sub frmPrintClassPhotoCatalog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Only a value other than -1 changes the window title.
        If PrintCatalogue <> -1 Then
            Text = "Εκτύπωση Καταλόγου Τμήματος/Συνδιδασκαλίας"
        End If
        LoadClasses()

        'Συνδιδασκαλίες
        Dim dtSynds As New DataTable
        ' The join keeps only choices that also appear as TmSynd in the timetable, and yields one
        ' row per matching pair, so Distinct removes the repeats.
        Dim qSynds = From StudentChoices In StudentChoices_
            Join TimeTable In TimeTable_
            On StudentChoices.Item("CHoice") Equals TimeTable.Item("TmSynd")
            Order By StudentChoices("Choice") Ascending
            Select StudentChoices("Choice")
        qSynds = qSynds.Distinct
        dtSynds = New DataTable
        dtSynds.Columns.Add("Choice", Type.GetType("System.String"))
        For Each dr As Object In qSynds
            Dim myrow As DataRow = dtSynds.NewRow
            myrow("Choice") = dr
            dtSynds.Rows.Add(myrow)
        Next

        cbSynd.DataSource = dtSynds
        cbSynd.DisplayMember = "Choice"
    End Sub

    ''' <summary>
    ''' Rebinds cbClass to a fresh table of distinct non-empty class names; it runs on load and each
    ''' time chkNoStirixi changes.
    ''' </summary>
    Private Sub LoadClasses()
        'Τμήματα
        Dim QClasses = (From Students In Students_
            Where Students.Item("Class") <> ""
            Order By Students.Item("Class") Ascending
            Select Students("Class")).Distinct

        ' When ticked, only students whose AM is below AM_Kanenas contribute classes.
        If chkNoStirixi.Checked Then
            QClasses = (From Students In Students_
                Where Students.Item("Class") <> "" And Students.Item("AM") < AM_Kanenas
                Order By Students.Item("Class") Ascending
                Select Students("Class")).Distinct
        End If

        Dim dtClasses = New DataTable
        dtClasses.Columns.Add("Class", Type.GetType("System.String"))
        For Each dr As Object In QClasses
            Dim myrow As DataRow = dtClasses.NewRow
            myrow("Class") = dr
            dtClasses.Rows.Add(myrow)
        Next

        ' Replacing DataSource resets the selection, and the print-all paths in cmdPrint_Click and
        ' PrintAbsence go through this same list.
        cbClass.DataSource = dtClasses
        cbClass.DisplayMember = "Class"
    End Sub

    Private Sub chkNoStirixi_CheckedChanged(sender As Object, e As EventArgs) Handles chkNoStirixi.CheckedChanged

        LoadClasses()

    End Sub
End Class
