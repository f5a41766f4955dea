' Exports tabular data from the application to Excel through COM interop, or to delimited text
' files. The three Excel routines follow the same steps: start Excel with alerts off, write a
' header row and then data rows from row 2 into a new workbook, wrap the used range in a styled
' table, set the page to print one page wide, then show Excel, release the COM references and
' report completion. The grid routine exports only visible columns and rows. The table routines
' can pass each value through frmSelectTeacher.RemoveDiacritics and upper-case it. The CSV routine
' checks every target file for a lock before writing any, then writes each table and opens the
' file it wrote.
Imports Excel = Microsoft.Office.Interop.Excel

Module ExportExcel
    ''' <summary>
    ''' Εξαγωγή των Εγγραφών ενος DataGridView στο MS Excel
    ''' </summary>
    ''' <param name="DGV">Το Όνομα του dataGridView προς εκτύπωση</param>
    Public Sub ExportDGVtoExcel(ByVal DGV As DataGridView)
        Dim oExcel As Excel.Application
        Dim oBook As Excel.Workbook
        Dim oSheet As Excel.Worksheet
        Dim missing As Object = System.Reflection.Missing.Value

        'Start Excel and get application object.
        oExcel = New Excel.Application
        ' Alerts stay off while the workbook is built, so Excel shows no prompts; they are
        ' switched back on before Excel is made visible.
        oExcel.DisplayAlerts = False
        'Get a new workbook.
        oBook = oExcel.Workbooks.Add(missing)
        'Add table headers going cell by cell.
        oSheet = oBook.Sheets("sheet1")

        ' Counts only visible columns, so sheet columns stay packed and 1-based. For example, if
        ' grid columns 0 and 2 are visible and column 1 is hidden, they go to sheet columns 1 and
        ' 2.
        Dim nColumns As Integer = 0
        For q As Integer = 0 To DGV.ColumnCount - 1
            If DGV.Columns(q).Visible = True Then
                nColumns += 1
                oSheet.Cells(1, nColumns) = DGV.Columns(q).HeaderText.ToString
            End If
        Next

        ' Row 1 holds the headers, so the first visible grid row goes to row 2.
        Dim nRows As Integer = 1
        For i As Integer = 0 To DGV.RowCount - 1
            If DGV.Rows(i).Visible = True Then
                nRows += 1
                ' Resetting the count for each row makes its visible cells start at column 1,
                ' lined up under the headers.
                nColumns = 0
                For j As Integer = 0 To DGV.ColumnCount - 1
                    If DGV.Columns(j).Visible = True Then
                        nColumns += 1
                        ' A null cell value is skipped, which leaves that Excel cell empty.
                        If Not IsNothing(DGV(j, i).Value) Then
                            ' Only visible rows are counted, so hidden rows leave no empty
                            ' sheet row.
                            oSheet.Cells(nRows, nColumns) = DGV(j, i).Value
                        End If
                    End If
                Next
            End If
        Next
        oSheet.Columns.AutoFit()
        ' UsedRange spans the header and data rows. xlYes marks the first row as the table header.
        ' The name is set so the next line can look the table up.
        oSheet.ListObjects.Add(Excel.XlListObjectSourceType.xlSrcRange, oSheet.UsedRange, , Excel.XlYesNoGuess.xlYes).Name = "Table1"
        oSheet.ListObjects("Table1").TableStyle = "TableStyleLight15"
        ' Setting Zoom to False makes Excel scale by the FitToPages values: one page wide, with as
        ' many pages tall as needed.
        With oSheet.PageSetup
            .PrintArea = oSheet.UsedRange.Address
            .FitToPagesWide = 1
            .Zoom = False
            .FitToPagesWide = 1
            .FitToPagesTall = False
        End With

        oExcel.DisplayAlerts = True
        ' Making Excel visible hands the workbook to the user; the Excel instance is not closed
        ' here.
        oExcel.Visible = True
        ' Drops this method's COM references to the three objects.
        ReleaseObject(oExcel)
        ReleaseObject(oBook)
        ReleaseObject(oSheet)
        MsgBox("Η εξαγωγή ολοκληρώθηκε.")
    End Sub

    ''' <summary>
    ''' Εξαγωγή των Εγγραφών ενος Datatable στο MS Excel
    ''' </summary>
    ''' <param name="DT">Ο πίνακας DataTable προς εξαγωγή</param>
    Public Sub ExportDTtoExcel(ByVal DT As DataTable, ByVal AllCaps As Boolean)
        Dim oExcel As Excel.Application
        Dim oBook As Excel.Workbook
        Dim oSheet As Excel.Worksheet
        Dim missing As Object = System.Reflection.Missing.Value

        'Start Excel and get application object.
        oExcel = New Excel.Application
        oExcel.DisplayAlerts = False
        'Get a new workbook.
        oBook = oExcel.Workbooks.Add(missing)
        'Add table headers going cell by cell.
        oSheet = oBook.Sheets("sheet1")

        ' Every column is exported, and its ColumnName is used as the header.
        Dim nColumns As Integer = 0
        For q As Integer = 0 To DT.Columns.Count - 1
            nColumns += 1
            oSheet.Cells(1, nColumns) = DT.Columns(q).ColumnName.ToString
        Next

        ' DataRow i is written to sheet row i + 2, so the first record lands in row 2, under the
        ' headers.
        For i As Integer = 0 To DT.Rows.Count - 1
            nColumns = 0
            For j As Integer = 0 To DT.Columns.Count - 1
                nColumns += 1
                ' DBNull values are skipped, so database nulls become empty cells.
                If Not IsNothing(DT.Rows(i).Item(j)) AndAlso Not IsDBNull(DT.Rows(i).Item(j)) Then
                    ' With AllCaps, the stripped and upper-cased string is written; otherwise the
                    ' raw value is assigned.
                    If AllCaps = True Then
                        oSheet.Cells(i + 2, nColumns) = frmSelectTeacher.RemoveDiacritics(DT.Rows(i).Item(j)).ToString.ToUpper
                    Else
                        oSheet.Cells(i + 2, nColumns) = DT.Rows(i).Item(j)
                    End If

                End If
            Next
        Next
        oSheet.Columns.AutoFit()
        oSheet.ListObjects.Add(Excel.XlListObjectSourceType.xlSrcRange, oSheet.UsedRange, , Excel.XlYesNoGuess.xlYes).Name = "Table1"
        oSheet.ListObjects("Table1").TableStyle = "TableStyleLight15"
        With oSheet.PageSetup
            .PrintArea = oSheet.UsedRange.Address
            .FitToPagesWide = 1
            .Zoom = False
            .FitToPagesWide = 1
            .FitToPagesTall = False
        End With

        oExcel.DisplayAlerts = True
        oExcel.Visible = True
        ReleaseObject(oExcel)
        ReleaseObject(oBook)
        ReleaseObject(oSheet)
        MsgBox("Η εξαγωγή ολοκληρώθηκε.")
    End Sub

    ''' <summary>
    ''' Εξαγωγή των Εγγραφών ενος Datatable στο MS Excel
    ''' </summary>
    ''' <param name="DTs">Οι πίνακες DataTable προς εξαγωγή, ένας σε κάθε φύλλο</param>
    Public Sub ExportDTstoExcel(ByVal DTs As DataTable(), ByVal AllCaps As Boolean)
        Dim oExcel As Excel.Application
        Dim oBook As Excel.Workbook
        Dim oSheet As Excel.Worksheet
        Dim missing As Object = System.Reflection.Missing.Value

        'Start Excel and get application object.
        oExcel = New Excel.Application
        oExcel.DisplayAlerts = False
        'Get a new workbook.
        oBook = oExcel.Workbooks.Add(missing)
        'Add table headers going cell by cell.
        oSheet = oBook.Sheets("sheet1")
        ' Sheets are found by the default names Excel gives them, "Sheet" followed by a number.
        ' Table c is looked up as "Sheet" & c, so the first table uses the existing Sheet1 and
        ' later tables use the sheet added just before the lookup.
        Dim SheetsNames As String = "Sheet"
        Dim c As Integer = 1
        For Each DT As DataTable In DTs
            ' The first table reuses the sheet the new workbook already has; each later table gets
            ' a new sheet added first.
            If Not c = 1 Then
                oBook.Sheets.Add()
            End If
            oSheet = oBook.Sheets(SheetsNames & c)
            c += 1
            Dim nColumns As Integer = 0
            For q As Integer = 0 To DT.Columns.Count - 1
                nColumns += 1
                oSheet.Cells(1, nColumns) = DT.Columns(q).ColumnName.ToString
            Next

            For i As Integer = 0 To DT.Rows.Count - 1
                nColumns = 0
                For j As Integer = 0 To DT.Columns.Count - 1
                    nColumns += 1
                    ' DBNull.ToString returns an empty string, so this test skips database nulls
                    ' as well as empty strings.
                    If Not IsNothing(DT.Rows(i).Item(j)) AndAlso DT.Rows(i).Item(j).ToString <> "" Then
                        If AllCaps = True Then
                            oSheet.Cells(i + 2, nColumns) = frmSelectTeacher.RemoveDiacritics(DT.Rows(i).Item(j)).ToString.ToUpper
                        Else
                            oSheet.Cells(i + 2, nColumns) = DT.Rows(i).Item(j)
                        End If

                    End If
                Next
            Next
            oSheet.Columns.AutoFit()
            ' c was already incremented, so c - 1 is the table's 1-based position, for example
            ' Table1 and Table2. This keeps table names distinct within the workbook.
            Dim TableName As String = "Table" & (c - 1)
            oSheet.ListObjects.Add(Excel.XlListObjectSourceType.xlSrcRange, oSheet.UsedRange, , Excel.XlYesNoGuess.xlYes).Name = TableName
            oSheet.ListObjects(TableName).TableStyle = "TableStyleLight15"
            With oSheet.PageSetup
                .PrintArea = oSheet.UsedRange.Address
                .FitToPagesWide = 1
                .Zoom = False
                .FitToPagesWide = 1
                .FitToPagesTall = False
            End With
        Next
        oExcel.DisplayAlerts = True
        oExcel.Visible = True
        ReleaseObject(oExcel)
        ReleaseObject(oBook)
        ReleaseObject(oSheet)
        MsgBox("Η εξαγωγή ολοκληρώθηκε.")
    End Sub
    ''' <summary>
    ''' Απελευθέρωση Χώρου μετά από την επεξεργασία του Αρχείου στο Excel
    ''' </summary>
    Private Sub ReleaseObject(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub
    ''' <summary>
    ''' dts and filenames are paired by index. If their lengths differ, a message is shown and
    ''' nothing is written.
    ''' </summary>
    Public Sub DataTableToCSV(ByRef dts As DataTable(), ByVal filenames As String(), ByVal Qualifier As String, ByVal Delimiter As String)
        Dim i As Integer
        If Not dts.Length = filenames.Length Then
            MsgBox("Το μέγεθος του DataTable Array πρέπει να είναι το ίδιο με το filenames Array", MsgBoxStyle.OkOnly, "Error")
        Else
            ' Every target is checked before any file is written, so one locked file cancels the
            ' whole export.
            For Each FileName As String In filenames
                Dim Folder As String = "RegistrationCSV"
                ' The folder path is relative, so it is resolved against the current working
                ' directory.
                System.IO.Directory.CreateDirectory(Folder)
                Dim filenameCSV As String = FileName & ".csv"
                Dim MyFileInfo As New System.IO.FileInfo(Folder & "\" & filenameCSV)
                If IsFileOpen(MyFileInfo) Then
                    System.Windows.Forms.MessageBox.Show("Το αρχείο '" & Folder & "\" & filenameCSV & "' είναι ανοικτό." & vbCrLf &
                                                         "Κλείστε το και δοκιμάστε ξανά." & vbCrLf &
                                                         "Η διαδικασία εξαγωγής ακυρώθηκε", "Εξαγωγή", System.Windows.Forms.MessageBoxButtons.OK,
                                                         System.Windows.Forms.MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If

            Next
            i = 0
            For Each dt As DataTable In dts
                Dim Folder As String = "RegistrationCSV"
                System.IO.Directory.CreateDirectory(Folder)
                Dim FileName As String = filenames(i) & ".csv"
                i = i + 1
                ' False overwrites any existing file. Encoding.Unicode writes UTF-16 little-endian
                ' text.
                Dim exportfile As New System.IO.StreamWriter(Folder & "\" & FileName, False, System.Text.Encoding.Unicode)
                Dim build As New System.Text.StringBuilder()

                ' count only decides whether a delimiter goes before each header name.
                Dim count As Integer = 1
                Dim columnsList As New System.Text.StringBuilder()

                For Each column As DataColumn In dt.Columns
                    If count = 1 Then
                        columnsList.Append(Qualifier & column.ColumnName & Qualifier)
                    Else
                        columnsList.Append(Delimiter & Qualifier & column.ColumnName & Qualifier)
                    End If
                    count += 1
                Next

                exportfile.WriteLine(columnsList.ToString())
                exportfile.Flush()

                For Records As Integer = 0 To dt.Rows.Count - 1
                    Dim stringImploder2 As New System.Text.StringBuilder()
                    Dim dataList As String = ""
                    For t As Integer = 0 To dt.Columns.Count - 1
                        If t = 0 Then
                            ' Each value is wrapped in the qualifier, and any qualifier inside the
                            ' value is doubled. For example, with qualifier " the value 5"x is
                            ' written as "5""x". Null and DBNull values become empty fields
                            ' through ToString.
                            dataList = dataList & Qualifier & Microsoft.VisualBasic.Strings.Replace(dt.Rows(Records).Item(t).ToString, Qualifier, Qualifier & Qualifier) & Qualifier
                        Else
                            dataList = dataList & Delimiter & Qualifier & Microsoft.VisualBasic.Strings.Replace(dt.Rows(Records).Item(t).ToString, Qualifier, Qualifier & Qualifier) & Qualifier
                        End If
                    Next
                    exportfile.WriteLine(dataList)
                    exportfile.Flush()
                Next
                ' The writer is closed before the file is opened, so the other program sees the
                ' complete content.
                exportfile.Close()
                exportfile = Nothing
                ' This opens the file in its associated program. While that program holds it, the
                ' next export of the same name is refused by the check above. Where no program
                ' opens .csv files (Mono's shell execute cannot), the file stays written and the
                ' export goes on with the next table.
                Try
                    Process.Start(Folder & "\" & FileName)
                Catch ex As System.ComponentModel.Win32Exception
                End Try
                GC.Collect()
            Next
            MsgBox("Η εξαγωγή ολοκληρώθηκε.")
        End If
    End Sub
    ''' <summary>
    ''' Έλεγχος για το Ανοικτό Αρχείο
    ''' </summary>
    Private Function IsFileOpen(ByVal file As System.IO.FileInfo) As Boolean
        Dim stream As System.IO.FileStream = Nothing
        Try
            ' Opening with FileShare.None fails while another process holds the file. A file that
            ' does not exist raises an IOException whose code is not 32 or 33, so the function
            ' returns False and the export may create the file. Exceptions other than IOException
            ' also return False.
            stream = file.Open(System.IO.FileMode.Open, System.IO.FileAccess.ReadWrite, System.IO.FileShare.None)
            stream.Close()
        Catch ex As System.IO.IOException
            If IsFileLocked(ex) Then
                Return True
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Έλεγχος για το αν το Αρχείο είναι ανοικτό
    ''' </summary>
    Private Function IsFileLocked(ByVal exception As Exception) As Boolean
        ' The low 16 bits of the HRESULT carry the Win32 error code. For example, 0x80070020 And
        ' &HFFFF gives 32, the sharing violation, and 33 is the lock violation.
        Dim errorCode As Integer = System.Runtime.InteropServices.Marshal.GetHRForException(exception) And &HFFFF
        Return errorCode = 32 OrElse errorCode = 33
    End Function
End Module
