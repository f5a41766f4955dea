Imports System
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Module SubstitutesModule
    Function RunSqlAccess(ByVal strSql As String)
        Return RunSqlAccessR(strSql)
    End Function

    Sub SubExportDGVtoExcel(DGV As DataGridView, dtpValue As Date)
        Dim xlApp As Excel.Application
        Dim xlBook As Excel.Workbook
        Dim xlSheet As Excel.Worksheet
        Dim misValue As Object = System.Reflection.Missing.Value
        Dim Ultimate_Cell As String
        Dim LastUsedRow As Integer

        Dim DelimiterChars As String = "$"
        Dim splitresults As String()

        Dim X As Integer
        Dim Y As Integer

        Dim DayOfTheWeek As String
        Dim DateOfTheWeek As String

        Dim RowColourWidth As Integer = 25
        Dim RowColourHeight As Integer = 30

        xlApp = New Excel.Application
        xlBook = xlApp.Workbooks.Add(misValue)
        xlSheet = xlBook.Sheets("sheet1")

        'Ημέρα-Ημερομηνία
        DayOfTheWeek = dtpValue.ToString("dddd")
        ' The "/" in this format is replaced by the current culture's date separator.
        DateOfTheWeek = dtpValue.ToString("dd/MM/yyyy")

        'Απόδοση τίτλου πάνω αριστερά.
        xlSheet.Cells(1, 1) = "ΔΕΛΤΙΟ ΑΝΑΠΛΗΡΩΣΕΩΝ / ΑΛΛΑΓΩΝ ΚΑΘΗΓΗΤΩΝ"

        'Απόδοση ημέρας και ημερομηνίας στο επάνω μέρος της σελίδας.
        xlSheet.Cells(2, 1) = "ΗΜΕΡΑ: " & DayOfTheWeek

        ' Nine columns means the name plus eight periods. The date goes in the last column either
        ' way.
        If DGV.ColumnCount = 9 Then
            xlSheet.Cells(2, 9) = "ΗΜΕΡΟΜΗΝΙΑ: " & DateOfTheWeek
        Else
            xlSheet.Cells(2, 8) = "ΗΜΕΡΟΜΗΝΙΑ: " & DateOfTheWeek
        End If

        'Ως κεφαλίδα ο τίτλος του κάθε πεδίου.
        xlSheet.Cells(3, 1) = "ΟΝΟΜΑ ΑΠΟΝΤΑ"
        xlSheet.Cells(3, 2) = "1η Περίοδος"
        xlSheet.Cells(3, 3) = "2η Περίοδος"
        xlSheet.Cells(3, 4) = "3η Περίοδος"
        xlSheet.Cells(3, 5) = "4η Περίοδος"
        xlSheet.Cells(3, 6) = "5η Περίοδος"
        xlSheet.Cells(3, 7) = "6η Περίοδος"
        xlSheet.Cells(3, 8) = "7η Περίοδος"

        If DGV.ColumnCount = 9 Then
            xlSheet.Cells(3, 9) = "8η Περίοδος"
        End If

        'Ημέρα-Ημερομηνία. Βάλε τους να είναι έντονοι.
        xlSheet.Cells(2, 1).Font.Bold = TriState.True
        xlSheet.Cells(2, 8).Font.Bold = TriState.True

        'Ημέρα-Ημερομηνία. Στοίχισέ τους δεξιά.
        xlSheet.Cells(2, 8).HorizontalAlignment = Excel.Constants.xlRight

        If DGV.ColumnCount = 9 Then
            xlSheet.Cells(2, 9).Font.Bold = TriState.True
            xlSheet.Cells(2, 9).HorizontalAlignment = Excel.Constants.xlRight
        End If

        'Κατέβασε τα δεδομένα από το datagridview στο excel.
        For X = 0 To DGV.RowCount - 1
            For Y = 0 To DGV.ColumnCount - 1
                ' Item takes (column, row). Data starts at row 4, under the three header rows, and
                ' grid cells with no value are left blank.
                If Not IsNothing(DGV.Item(Y, X).Value) Then xlSheet.Cells(X + 4, Y + 1) = DGV.Item(Y, X).Value.ToString()
            Next
        Next

        'Πάρε τον δείκτη της τελευταίας γραμμής που εγγράφηκε.
        Ultimate_Cell = xlSheet.Cells.SpecialCells(XlCellType.xlCellTypeLastCell).Address

        'Σπάσε το Ultimate_Cell με διαχωριστή το $.
        splitresults = Split(Expression:=Ultimate_Cell, Delimiter:=DelimiterChars)
        'Πάρε την τρίτη τιμή ως LastUsedRow. (Μην ξεχνάς ότι ο πρώτος στοιχείο του πίνακα είναι το 0).
        LastUsedRow = splitresults(2)

        'Πρόσεξε τα περιγράμματα.
        With xlSheet.Range("A4:" & Ultimate_Cell)
            ' Ultimate_Cell is an absolute address such as "$I$22". Split on "$" that gives "",
            ' "I", "22", so LastUsedRow above holds the last used row, 22.
            .BorderAround2(XlLineStyle.xlContinuous, XlBorderWeight.xlThick, XlColorIndex.xlColorIndexAutomatic)
            .Borders(XlBordersIndex.xlInsideHorizontal).LineStyle = XlLineStyle.xlDot
            .Borders(XlBordersIndex.xlInsideVertical).LineStyle = XlLineStyle.xlDot
        End With

        'Προσάρμοσε το πλάτος της κάθε στήλης στο περιεχόμενό της.
        If DGV.ColumnCount = 9 Then
            xlSheet.Range("A:I").Columns.AutoFit()
        Else
            xlSheet.Range("A:H").Columns.AutoFit()
        End If

        'Πλάτος στηλών
        xlSheet.Rows.AutoFit()
        xlSheet.Range("A4:" & Ultimate_Cell).WrapText = True
        xlSheet.Range("A4:" & Ultimate_Cell).HorizontalAlignment = Excel.Constants.xlCenter
        xlSheet.Range("A4:" & Ultimate_Cell).VerticalAlignment = Excel.Constants.xlCenter
        xlSheet.Range("A:A").HorizontalAlignment = Excel.Constants.xlLeft

        If DGV.ColumnCount = 9 Then
            xlSheet.Range("A1:I1").HorizontalAlignment = Excel.Constants.xlColor1
        Else
            xlSheet.Range("A1:H1").HorizontalAlignment = Excel.Constants.xlColor1
        End If

        xlSheet.Range("A:A").ColumnWidth = 23

        If DGV.ColumnCount = 9 Then
            xlSheet.Range("B:I").ColumnWidth = RowColourWidth
        Else
            xlSheet.Range("B:H").ColumnWidth = RowColourWidth
        End If

        ' Set the title font size to 14
        xlSheet.Range("A1").Font.Size = 14

        for each xls as object in xlSheet.Range("A4:" & Ultimate_Cell)
            Dim xlsize as Integer = len(xls.value)

            if xlsize >= 0 and xlsize <= 22  then
                xls.font.size = 11
            else
                xls.font.size = 9
            end if
        next

        ' Set the WorkSheet Colour Columns
        For X = 7 To LastUsedRow Step 6
            If DGV.ColumnCount = 9 Then
                ' Shades every other three-row block, starting with rows 7–9. Rows 4–6 and 10–12
                ' stay unshaded.
                xlSheet.Range("A" & X & ":I" & X + 2).Interior.Color = System.Drawing.Color.LightGray
            Else
                xlSheet.Range("A" & X & ":H" & X + 2).Interior.Color = System.Drawing.Color.LightGray
            End If
        Next

        For X = 4 To LastUsedRow Step 3
            xlSheet.Range(X & ":" & X).RowHeight = RowColourHeight
            xlSheet.Range(X & ":" & X).Font.Bold = TriState.True
            ' Each absent teacher takes three rows, so the name cell in column A is merged over
            ' them. Only the top cell's value is kept, so the name (second row) is moved up first.
            xlSheet.Cells(X, 1) = xlSheet.Cells(X + 1, 1).Value
            xlSheet.Range("A" & X & ":A" & X + 2).Merge()
        Next

        'Προσδιόρισε τις γραμμές επανεμφάνισης της σελίδας.
        With xlSheet.PageSetup
            ' The title, day and period headers repeat at the top of every printed page.
            .PrintTitleRows = "1:3"
            .PrintTitleColumns = ""
        End With

        ''Πάρα τις ρυθμίσεις από το settings των στοιχείων του σχολείου μας.
        'Create a Select query to get the settings from Database.
        Dim SettingsQuery = Settings_.AsEnumerable() _
          .Select(Function(Settings) New With {.SchoolName = Settings("SchoolName"), .SchoolYear = Settings("SchoolYear")})

        ' Creates a new DataTable for the answer while adding the corresponded columns.
        Dim _DT As New System.Data.DataTable()
        _DT.Columns.Add("SchoolName", Type.GetType("System.String"))
        _DT.Columns.Add("SchoolYear", Type.GetType("System.String"))

        ' Insert the row to the DataTable.
        For Each Raw In SettingsQuery
            ' Every settings row is copied, but the header reads only Rows(0). At least one row
            ' must exist or that indexing fails.
            Dim _DR As DataRow = _DT.NewRow()
            _DR("SchoolName") = Raw.SchoolName
            _DR("SchoolYear") = Raw.SchoolYear
            _DT.Rows.Add(_DR)
        Next

        'Να είναι το ίδιο για όλες τις ημερομηνίες, ώστε να παίνει πάνω κάτω στον ίδιο χώρο.
        For Y = 4 To LastUsedRow
            X = Y
            ' Rows 4, 7, 10… start a teacher's three-row block and may grow to 30 points. The
            ' other two rows of the block are held to 17.
            If ((X - 4) Mod 3 = 0) Then
                For Each mycell As Excel.Range In xlSheet.Range("B" & X & ":" & "I" & X)
                    mycell.Font.Size = 11
                    mycell.Columns.AutoFit()

                    ' Shrinks the font one point at a time until the autofitted column fits within
                    ' 25 and the row fits its limit. The font never goes below size 1.
                    Do While ((mycell.ColumnWidth > RowColourWidth) Or (mycell.RowHeight > RowColourHeight)) And (mycell.Font.Size > 1)
                        mycell.Font.Size = mycell.Font.Size - 1
                        mycell.EntireColumn.ColumnWidth = RowColourWidth
                        mycell.Columns.AutoFit()
                    Loop

                    ' AutoFit leaves a content-based width, so every column is set back to 25 to
                    ' keep the periods equal.
                    mycell.EntireColumn.ColumnWidth = RowColourWidth

                Next
            Else
                For Each mycell As Excel.Range In xlSheet.Range("B" & X & ":" & "I" & X)
                    mycell.Font.Size = 11
                    mycell.Columns.AutoFit()

                    Do While ((mycell.ColumnWidth > RowColourWidth) Or (mycell.RowHeight > 17)) And (mycell.Font.Size > 1)
                        mycell.Font.Size = mycell.Font.Size - 1
                        mycell.EntireColumn.ColumnWidth = RowColourWidth
                        mycell.Columns.AutoFit()
                    Loop

                    mycell.EntireColumn.ColumnWidth = RowColourWidth
                Next
            End If

        Next Y

        'Προσάρμοσε τις ρυθμίσεις των περιθώριων.
        With xlSheet.PageSetup
            'Στα αριστερά ---> Όνομα σχολικής μονάδας 
            .LeftHeader = _DT.Rows(0)("SchoolName")
            .CenterHeader = ""
            .RightHeader = "ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & _DT.Rows(0)("SchoolYear")
            .LeftFooter = ""
            .CenterFooter = ""
            .RightFooter = ""
            .LeftMargin = xlApp.CentimetersToPoints(0.64)
            .RightMargin = xlApp.CentimetersToPoints(0.64)
            .TopMargin = xlApp.CentimetersToPoints(1.91)
            .BottomMargin = xlApp.CentimetersToPoints(1.91)
            .HeaderMargin = xlApp.CentimetersToPoints(0.76)
            .FooterMargin = xlApp.CentimetersToPoints(0.76)
            .CenterHorizontally = True
            .Orientation = XlPageOrientation.xlLandscape
            .PaperSize = XlPaperSize.xlPaperA4
            ' Excel applies FitToPagesWide only while Zoom is False.
            .Zoom = False
            ' 1 page wide by any number of pages tall.
            .FitToPagesWide = 1
        End With
        For Y = 0 To DGV.ColumnCount - 1
        Next

        'Άνοιξε το Excel για να γίνει η προεπισκόπηση της εκτύπωσης.
        xlApp.Visible = True

        'Έφερε το χαρτί της όπως θα εμφανιστεί κατα την εκτύπωση.
        xlSheet.PrintPreview(misValue)
        ' These calls drop the interop references but do not quit Excel, so the visible instance
        ' stays open.
        releaseObject(xlApp)
        releaseObject(xlBook)
        releaseObject(xlSheet)
        MsgBox("Η εξαγωγή ολοκληρώθηκε.")
    End Sub

    ''' <summary>
    ''' Because obj is ByVal, setting it to Nothing clears only the local copy. Failures are
    ''' swallowed, and a full garbage collection runs on each call.
    ''' </summary>
    Private Sub releaseObject(ByVal obj As Object)
        Try
            runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub
End Module
