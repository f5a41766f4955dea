' Stand-in for Microsoft Excel's interop assembly (Microsoft.Office.Interop.Excel): plain classes with only the
' types, members and enum values that Melvirel calls. There is no Excel on this machine: workbooks are opened,
' changed and saved as .xlsx through ClosedXML. A workbook that the program only shows (Application.Visible = True,
' Worksheet.PrintPreview) and never saves is saved into the folder "Office" under the temp folder, named after the
' workbook (Book1.xlsx, Book2.xlsx, … counted per process), so that its result can be read.
Imports System.IO
Imports System.Runtime.InteropServices
Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

    Public Class Application
        Private ReadOnly _workbooks As Workbooks
        Private _visible As Boolean

        Public Sub New()
            _workbooks = New Workbooks(Me)
        End Sub

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return _workbooks
            End Get
        End Property

        ''' <summary>
        ''' Only stored: nothing here reads it, so no prompt is ever shown or suppressed, whereas
        ''' Excel uses it to decide whether to ask the user before overwriting files or discarding
        ''' changes.
        ''' </summary>
        Public Property DisplayAlerts As Boolean = True

        ''' <summary>Showing Excel stands for handing the workbooks to the user: each open workbook is saved into
        ''' the Office folder under the temp folder.</summary>
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                ' Excel only shows its window here; this stub saves every open workbook each time
                ' Visible is set to True, and setting False leaves the workbooks as they are.
                _visible = value
                If value Then
                    For Each wb As Workbook In _workbooks.Items
                        wb.SaveShown()
                    Next
                End If
            End Set
        End Property

        Public Function CentimetersToPoints(Centimeters As Double) As Double
            Return Centimeters * 72.0 / 2.54
        End Function

        ''' <summary>
        ''' Every workbook is discarded unsaved even when DisplayAlerts is True, where Excel would
        ''' ask the user about unsaved changes.
        ''' </summary>
        Public Sub Quit()
            _workbooks.Close()
        End Sub
    End Class

    Public Class Workbooks
        Private Shared _bookCounter As Integer = 0
        Friend ReadOnly Items As New List(Of Workbook)
        Private ReadOnly _app As Application

        Friend Sub New(app As Application)
            _app = app
        End Sub

        ''' <summary>A new workbook with one sheet, "Sheet1". The template argument is not used (the program passes
        ''' Missing).</summary>
        Public Function Add(Optional Template As Object = Nothing) As Workbook
            Dim xl As New XLWorkbook()
            xl.AddWorksheet("Sheet1")
            ' The counter is Shared, so book numbers keep rising across every Application in the
            ' process, whereas each Excel instance numbers its own new workbooks; every new
            ' workbook here has one sheet, whatever Excel's setting for new workbooks.
            Dim n As Integer = System.Threading.Interlocked.Increment(_bookCounter)
            Dim wb As New Workbook(_app, xl, "Book" & n, Nothing)
            Items.Add(wb)
            Return wb
        End Function

        Public Function Open(Filename As String) As Workbook
            Dim path As String = Workbook.LocalPath(Filename)
            If Not File.Exists(path) Then
                Throw New COMException("Sorry, we couldn't find " & Filename & ". Is it possible it was moved, renamed or deleted?", &H800A03EC)
            End If
            Dim xl As XLWorkbook
            ' The file is read into memory and closed at once, so it stays free for other
            ' programs, whereas Excel keeps an open workbook's file locked until the workbook is
            ' closed.
            Using fs As New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                xl = New XLWorkbook(fs)
            End Using
            Dim wb As New Workbook(_app, xl, System.IO.Path.GetFileNameWithoutExtension(path), path)
            Items.Add(wb)
            Return wb
        End Function

        ''' <summary>Closes every workbook without saving it.</summary>
        Public Sub Close()
            For Each wb As Workbook In Items.ToArray()
                wb.Close(False)
            Next
        End Sub
    End Class

    Public Class Workbook
        Friend ReadOnly App As Application
        Friend XL As XLWorkbook
        Friend ReadOnly BookName As String
        Friend ReadOnly FilePath As String
        Friend Active As Worksheet
        Friend TableCounter As Integer = 0
        Private ReadOnly _sheets As Sheets
        Private ReadOnly _wrappers As New Dictionary(Of IXLWorksheet, Worksheet)

        Friend Sub New(app As Application, xl As XLWorkbook, name As String, path As String)
            Me.App = app
            Me.XL = xl
            BookName = name
            FilePath = path
            _sheets = New Sheets(Me)
            Dim first As IXLWorksheet = Nothing
            For Each ws As IXLWorksheet In xl.Worksheets
                If first Is Nothing Then first = ws
                If ws.TabActive Then first = ws : Exit For
            Next
            If first IsNot Nothing Then Active = Wrap(first)
        End Sub

        Friend Function Wrap(ws As IXLWorksheet) As Worksheet
            Dim w As Worksheet = Nothing
            If Not _wrappers.TryGetValue(ws, w) Then
                w = New Worksheet(Me, ws)
                _wrappers.Add(ws, w)
            End If
            Return w
        End Function

        Public ReadOnly Property Sheets As Sheets
            Get
                Return _sheets
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return Active
            End Get
        End Property

        ''' <summary>Closes the workbook; SaveChanges = True saves it first (to its file, or to the Office folder
        ''' for a new workbook).</summary>
        Public Sub Close(Optional SaveChanges As Object = Nothing)
            If XL Is Nothing Then Exit Sub
            ' An omitted SaveChanges (Nothing or Missing) discards changes silently, where Excel
            ' would ask the user when the workbook has unsaved changes and DisplayAlerts is True.
            If SaveChanges IsNot Nothing AndAlso Not TypeOf SaveChanges Is System.Reflection.Missing AndAlso CBool(SaveChanges) Then
                If FilePath Is Nothing Then SaveShown() Else XL.SaveAs(FilePath)
            End If
            XL.Dispose()
            XL = Nothing
            App.Workbooks.Items.Remove(Me)
        End Sub

        ''' <summary>Saves the workbook as the user would see it: Office\&lt;name&gt;.xlsx under the temp folder.</summary>
        Friend Sub SaveShown()
            If XL Is Nothing Then Exit Sub
            Dim folder As String = Path.Combine(Path.GetTempPath(), "Office")
            Directory.CreateDirectory(folder)
            XL.SaveAs(Path.Combine(folder, BookName & ".xlsx"))
        End Sub

        ''' <summary>The program writes Windows paths; on this machine the separator is "/".</summary>
        Friend Shared Function LocalPath(p As String) As String
            If p Is Nothing Then Return Nothing
            If Path.DirectorySeparatorChar <> "\"c Then p = p.Replace("\"c, Path.DirectorySeparatorChar)
            Return p
        End Function
    End Class

    Public Class Sheets
        Private ReadOnly _book As Workbook

        Friend Sub New(book As Workbook)
            _book = book
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _book.XL.Worksheets.Count
            End Get
        End Property

        ''' <summary>A sheet by its 1-based position or by its name (not case-sensitive).</summary>
        Default Public ReadOnly Property Item(Index As Object) As Object
            Get
                If TypeOf Index Is String Then
                    For Each ws As IXLWorksheet In _book.XL.Worksheets
                        If String.Equals(ws.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return _book.Wrap(ws)
                    Next
                Else
                    Dim i As Integer = CInt(Index)
                    If i >= 1 AndAlso i <= _book.XL.Worksheets.Count Then Return _book.Wrap(_book.XL.Worksheet(i))
                End If
                Throw New COMException("Invalid index.", &H8002000B)
            End Get
        End Property

        ''' <summary>Adds a sheet named "SheetN" (the next free number) before the active sheet and makes it the
        ''' active sheet.</summary>
        Public Function Add() As Object
            Dim n As Integer = _book.XL.Worksheets.Count + 1
            Dim found As IXLWorksheet = Nothing
            While _book.XL.Worksheets.TryGetWorksheet("Sheet" & n, found)
                n += 1
            End While
            Dim position As Integer = If(_book.Active Is Nothing, 1, _book.Active.WS.Position)
            Dim ws As IXLWorksheet = _book.XL.Worksheets.Add("Sheet" & n, position)
            _book.Active = _book.Wrap(ws)
            Return _book.Active
        End Function
    End Class

    Public Class Worksheet
        Friend Const MaxRows As Integer = 1048576
        Friend Const MaxColumns As Integer = 16384

        Friend ReadOnly Book As Workbook
        Friend ReadOnly WS As IXLWorksheet
        ''' <summary>Rows whose height the program set; the others take the height of their contents, as in
        ''' Excel.</summary>
        Friend ReadOnly FixedRowHeights As New HashSet(Of Integer)
        Private ReadOnly _listObjects As ListObjects
        Private ReadOnly _pageSetup As PageSetup

        Friend Sub New(book As Workbook, ws As IXLWorksheet)
            Me.Book = book
            Me.WS = ws
            _listObjects = New ListObjects(Me)
            _pageSetup = New PageSetup(Me)
        End Sub

        Public Property Name As String
            Get
                Return WS.Name
            End Get
            Set(value As String)
                WS.Name = value
            End Set
        End Property

        Public ReadOnly Property Cells As Global.Microsoft.Office.Interop.Excel.Range
            Get
                Return New Global.Microsoft.Office.Interop.Excel.Range(Me, 1, 1, MaxRows, MaxColumns, RangeMode.Cells)
            End Get
        End Property

        Public ReadOnly Property Rows As Global.Microsoft.Office.Interop.Excel.Range
            Get
                Return New Global.Microsoft.Office.Interop.Excel.Range(Me, 1, 1, MaxRows, MaxColumns, RangeMode.Rows)
            End Get
        End Property

        Public ReadOnly Property Columns As Global.Microsoft.Office.Interop.Excel.Range
            Get
                Return New Global.Microsoft.Office.Interop.Excel.Range(Me, 1, 1, MaxRows, MaxColumns, RangeMode.Columns)
            End Get
        End Property

        ''' <summary>A range by its A1 address: "A1", "A4:$I$22", "A:I", "4:4".</summary>
        Public ReadOnly Property Range(Cell1 As Object) As Global.Microsoft.Office.Interop.Excel.Range
            Get
                If TypeOf Cell1 Is Global.Microsoft.Office.Interop.Excel.Range Then Return DirectCast(Cell1, Global.Microsoft.Office.Interop.Excel.Range)
                Return Global.Microsoft.Office.Interop.Excel.Range.Parse(Me, CStr(Cell1))
            End Get
        End Property

        ''' <summary>From the first to the last cell that holds a value or a format; A1 on an empty sheet.</summary>
        Public ReadOnly Property UsedRange As Global.Microsoft.Office.Interop.Excel.Range
            Get
                Dim used As IXLRange = WS.RangeUsed(XLCellsUsedOptions.Contents Or XLCellsUsedOptions.NormalFormats Or XLCellsUsedOptions.MergedRanges)
                If used Is Nothing Then Return New Global.Microsoft.Office.Interop.Excel.Range(Me, 1, 1, 1, 1, RangeMode.Cells)
                Return New Global.Microsoft.Office.Interop.Excel.Range(Me, used.FirstRow.RowNumber, used.FirstColumn.ColumnNumber,
                                                                       used.LastRow.RowNumber, used.LastColumn.ColumnNumber, RangeMode.Cells)
            End Get
        End Property

        Public ReadOnly Property ListObjects As ListObjects
            Get
                Return _listObjects
            End Get
        End Property

        Public ReadOnly Property PageSetup As PageSetup
            Get
                Return _pageSetup
            End Get
        End Property

        ''' <summary>The preview is what the user gets: the workbook is saved into the Office folder.</summary>
        Public Sub PrintPreview(Optional EnableChanges As Object = Nothing)
            ' EnableChanges is ignored and no preview appears: the call returns right away,
            ' whereas Excel shows its print preview and waits for the user to close it.
            Book.SaveShown()
        End Sub

        Friend Function LastUsedRow() As Integer
            Dim r As IXLRow = WS.LastRowUsed(XLCellsUsedOptions.Contents Or XLCellsUsedOptions.NormalFormats Or XLCellsUsedOptions.MergedRanges)
            Return If(r Is Nothing, 0, r.RowNumber)
        End Function

        Friend Function LastUsedColumn() As Integer
            Dim c As IXLColumn = WS.LastColumnUsed(XLCellsUsedOptions.Contents Or XLCellsUsedOptions.NormalFormats Or XLCellsUsedOptions.MergedRanges)
            Return If(c Is Nothing, 0, c.ColumnNumber)
        End Function
    End Class

    Friend Enum RangeMode
        Cells
        Rows
        Columns
    End Enum

    Public Class Range
        Implements IEnumerable

        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly R1, C1, R2, C2 As Integer
        Friend ReadOnly Mode As RangeMode

        Friend Sub New(sheet As Worksheet, r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer, mode As RangeMode)
            Me.Sheet = sheet
            Me.R1 = Math.Min(r1, r2) : Me.R2 = Math.Max(r1, r2)
            Me.C1 = Math.Min(c1, c2) : Me.C2 = Math.Max(c1, c2)
            Me.Mode = mode
        End Sub

        ''' <summary>
        ''' Only A1-style references of one or two parts are understood; a sheet-qualified address,
        ''' a defined name or a comma-separated union, which Excel accepts, fails here.
        ''' </summary>
        Friend Shared Function Parse(sheet As Worksheet, address As String) As Range
            Dim parts() As String = address.Replace("$", "").Trim().Split(":"c)
            Dim a = ParseRef(parts(0))
            Dim b = If(parts.Length > 1, ParseRef(parts(1)), a)
            Dim r1 As Integer = a.Item1, c1 As Integer = a.Item2, r2 As Integer = b.Item1, c2 As Integer = b.Item2
            If r1 = 0 OrElse r2 = 0 Then r1 = 1 : r2 = Worksheet.MaxRows ' "A:I"
            If c1 = 0 OrElse c2 = 0 Then c1 = 1 : c2 = Worksheet.MaxColumns ' "4:4"
            Return New Range(sheet, r1, c1, r2, c2, RangeMode.Cells)
        End Function

        ''' <summary>"B7" → (7, 2); "B" → (0, 2); "7" → (7, 0).</summary>
        Private Shared Function ParseRef(s As String) As Tuple(Of Integer, Integer)
            Dim col As Integer = 0, i As Integer = 0
            s = s.Trim().ToUpperInvariant()
            While i < s.Length AndAlso Char.IsLetter(s(i))
                col = col * 26 + (AscW(s(i)) - AscW("A"c) + 1)
                i += 1
            End While
            Dim row As Integer = 0
            ' Trailing text that is not a number, as in "B7X", makes Integer.Parse throw a
            ' FormatException rather than the COMException that Excel raises for a bad address.
            If i < s.Length Then row = Integer.Parse(s.Substring(i))
            If col = 0 AndAlso row = 0 Then Throw New COMException("Exception from HRESULT: 0x800A03EC", &H800A03EC)
            Return Tuple.Create(row, col)
        End Function

        Friend Shared Function ColumnLetters(c As Integer) As String
            Dim s As String = ""
            While c > 0
                Dim m As Integer = (c - 1) Mod 26
                s = ChrW(AscW("A"c) + m) & s
                c = (c - 1) \ 26
            End While
            Return s
        End Function

        Private ReadOnly Property WholeColumns As Boolean
            Get
                Return R1 = 1 AndAlso R2 = Worksheet.MaxRows
            End Get
        End Property

        Private ReadOnly Property WholeRows As Boolean
            Get
                Return C1 = 1 AndAlso C2 = Worksheet.MaxColumns
            End Get
        End Property

        ''' <summary>The part of the range that can hold anything: whole rows and columns end at the last used
        ''' row and column.</summary>
        Private Function Bounded(ByRef rEnd As Integer, ByRef cEnd As Integer) As Boolean
            rEnd = If(WholeColumns, Math.Min(R2, Sheet.LastUsedRow()), R2)
            cEnd = If(WholeRows, Math.Min(C2, Sheet.LastUsedColumn()), C2)
            Return rEnd >= R1 AndAlso cEnd >= C1
        End Function

        Private Function XlRange() As IXLRange
            Return Sheet.WS.Range(R1, C1, R2, C2)
        End Function

        ''' <summary>Where a style goes: whole columns and rows carry it themselves, as in Excel.</summary>
        Private Function StyleTarget() As IXLStyle
            If WholeColumns AndAlso WholeRows Then Return Sheet.WS.Style
            If WholeColumns Then Return Sheet.WS.Columns(C1, C2).Style
            If WholeRows Then Return Sheet.WS.Rows(R1, R2).Style
            Return XlRange().Style
        End Function

        Private Function FirstCell() As IXLCell
            Return Sheet.WS.Cell(R1, C1)
        End Function

        ''' <summary>Cells(row, column) counts from the range's top-left cell; with one index, rows of a Rows range,
        ''' columns of a Columns range, and cells (left to right, then down) otherwise.</summary>
        Default Public Property Item(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Object
            Get
                Return Cell(RowIndex, ColumnIndex)
            End Get
            Set(value As Object)
                Cell(RowIndex, ColumnIndex).Value = value
            End Set
        End Property

        Private Function Cell(RowIndex As Object, ColumnIndex As Object) As Range
            Dim i As Integer = CInt(RowIndex)
            If ColumnIndex IsNot Nothing AndAlso Not TypeOf ColumnIndex Is System.Reflection.Missing Then
                Dim r As Integer = R1 + i - 1, c As Integer = C1 + CInt(ColumnIndex) - 1
                Return New Range(Sheet, r, c, r, c, RangeMode.Cells)
            End If
            Select Case Mode
                Case RangeMode.Rows
                    Return New Range(Sheet, R1 + i - 1, C1, R1 + i - 1, C2, RangeMode.Cells)
                Case RangeMode.Columns
                    Return New Range(Sheet, R1, C1 + i - 1, R2, C1 + i - 1, RangeMode.Cells)
                Case Else
                    Dim width As Integer = C2 - C1 + 1
                    Dim r As Integer = R1 + (i - 1) \ width, c As Integer = C1 + (i - 1) Mod width
                    Return New Range(Sheet, r, c, r, c, RangeMode.Cells)
            End Select
        End Function

        ''' <summary>One cell gives its value (Nothing when empty); several give a 1-based two-dimensional array.
        ''' Setting writes the value into every cell.</summary>
        Public Property Value As Object
            Get
                If R1 = R2 AndAlso C1 = C2 Then Return GetCellValue(FirstCell())
                Dim rEnd As Integer, cEnd As Integer
                ' Whole rows or columns give only their used part, and Nothing when the sheet is
                ' empty, whereas Excel gives an array covering the full range.
                If Not Bounded(rEnd, cEnd) Then Return Nothing
                Dim arr As Object(,) = CType(Array.CreateInstance(GetType(Object), New Integer() {rEnd - R1 + 1, cEnd - C1 + 1}, New Integer() {1, 1}), Object(,))
                For r As Integer = R1 To rEnd
                    For c As Integer = C1 To cEnd
                        arr(r - R1 + 1, c - C1 + 1) = GetCellValue(Sheet.WS.Cell(r, c))
                    Next
                Next
                Return arr
            End Get
            Set(value As Object)
                ' An array is not spread over the cells as Excel does with a two-dimensional
                ' array: SetCellValue writes the array's ToString text into every cell.
                For r As Integer = R1 To R2
                    For c As Integer = C1 To C2
                        SetCellValue(Sheet.WS.Cell(r, c), value)
                    Next
                Next
            End Set
        End Property

        Private Shared Function GetCellValue(cell As IXLCell) As Object
            Dim v As XLCellValue = cell.Value
            Select Case v.Type
                Case XLDataType.Blank : Return Nothing
                Case XLDataType.Boolean : Return v.GetBoolean()
                Case XLDataType.Number : Return v.GetNumber()
                Case XLDataType.Text : Return v.GetText()
                Case XLDataType.DateTime : Return v.GetDateTime()
                Case XLDataType.TimeSpan : Return v.GetTimeSpan().TotalDays
                Case Else : Return v.ToString()
            End Select
        End Function

        Private Shared Sub SetCellValue(cell As IXLCell, value As Object)
            If value Is Nothing OrElse TypeOf value Is DBNull Then
                cell.Clear(XLClearOptions.Contents)
            ElseIf TypeOf value Is String Then
                ' The string is stored as text, whereas Excel turns a string that looks like a
                ' number, date or formula into that kind of value when it is assigned to Value.
                cell.Value = DirectCast(value, String)
            ElseIf TypeOf value Is Boolean Then
                cell.Value = DirectCast(value, Boolean)
            ElseIf TypeOf value Is Date Then
                cell.Value = DirectCast(value, Date)
            ElseIf TypeOf value Is TimeSpan Then
                cell.Value = DirectCast(value, TimeSpan)
            ElseIf TypeOf value Is Byte OrElse TypeOf value Is SByte OrElse TypeOf value Is Short OrElse TypeOf value Is UShort OrElse
                   TypeOf value Is Integer OrElse TypeOf value Is UInteger OrElse TypeOf value Is Long OrElse TypeOf value Is ULong OrElse
                   TypeOf value Is Single OrElse TypeOf value Is Double OrElse TypeOf value Is Decimal Then
                cell.Value = Convert.ToDouble(value)
            ElseIf TypeOf value Is Range Then
                SetCellValue(cell, DirectCast(value, Range).Value)
            Else
                cell.Value = value.ToString()
            End If
        End Sub

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        Friend Sub ApplyStyle(action As Action(Of IXLStyle))
            action(StyleTarget())
        End Sub

        ''' <summary>
        ''' The getters that use this read only the top-left cell, whereas Excel gives Null when the
        ''' cells of the range differ.
        ''' </summary>
        Friend Function FirstStyle() As IXLStyle
            Return FirstCell().Style
        End Function

        Public Property HorizontalAlignment As Object
            Get
                Select Case FirstStyle().Alignment.Horizontal
                    Case XLAlignmentHorizontalValues.Left : Return Constants.xlLeft
                    Case XLAlignmentHorizontalValues.Right : Return Constants.xlRight
                    Case XLAlignmentHorizontalValues.Center : Return Constants.xlCenter
                    Case XLAlignmentHorizontalValues.CenterContinuous : Return Constants.xlColor1
                    Case Else : Return 1
                End Select
            End Get
            Set(value As Object)
                Dim h As XLAlignmentHorizontalValues
                Select Case CInt(value)
                    Case Constants.xlLeft : h = XLAlignmentHorizontalValues.Left
                    Case Constants.xlRight : h = XLAlignmentHorizontalValues.Right
                    Case Constants.xlCenter : h = XLAlignmentHorizontalValues.Center
                    ' The program gives the title row the value 7, which Excel takes as "center across selection".
                    Case Constants.xlColor1 : h = XLAlignmentHorizontalValues.CenterContinuous
                    Case Else : h = XLAlignmentHorizontalValues.General
                End Select
                ApplyStyle(Sub(s) s.Alignment.Horizontal = h)
            End Set
        End Property

        Public Property VerticalAlignment As Object
            Get
                Return If(FirstStyle().Alignment.Vertical = XLAlignmentVerticalValues.Center, CInt(Constants.xlCenter), -4107)
            End Get
            Set(value As Object)
                ' Anything other than xlCenter becomes bottom alignment, and the getter reports
                ' -4107 for anything but center, whereas Excel also keeps top, justify and
                ' distributed alignment.
                Dim v As XLAlignmentVerticalValues = If(CInt(value) = Constants.xlCenter, XLAlignmentVerticalValues.Center, XLAlignmentVerticalValues.Bottom)
                ApplyStyle(Sub(s) s.Alignment.Vertical = v)
            End Set
        End Property

        Public Property WrapText As Object
            Get
                Return FirstStyle().Alignment.WrapText
            End Get
            Set(value As Object)
                Dim w As Boolean = CBool(value)
                ApplyStyle(Sub(s) s.Alignment.WrapText = w)
            End Set
        End Property

        ''' <summary>In characters, as Excel counts column widths.</summary>
        Public Property ColumnWidth As Object
            Get
                Return Sheet.WS.Column(C1).Width
            End Get
            Set(value As Object)
                Dim w As Double = CDbl(value)
                ' A whole-row range sets widths only up to the last used column, whereas Excel
                ' sets every column of the range.
                Dim cEnd As Integer = If(WholeRows, Math.Max(C1, Sheet.LastUsedColumn()), C2)
                For c As Integer = C1 To cEnd
                    Sheet.WS.Column(c).Width = w
                Next
            End Set
        End Property

        ''' <summary>In points. A row whose height was never set is as high as its contents.</summary>
        Public Property RowHeight As Object
            Get
                ' A row whose height was never set reports the estimate from ContentHeight, not
                ' the height Excel computes from the rendered font.
                If Sheet.FixedRowHeights.Contains(R1) Then Return Sheet.WS.Row(R1).Height
                Return ContentHeight(R1)
            End Get
            Set(value As Object)
                Dim h As Double = CDbl(value)
                Dim rEnd As Integer = If(WholeColumns, Math.Max(R1, Sheet.LastUsedRow()), R2)
                For r As Integer = R1 To rEnd
                    Sheet.WS.Row(r).Height = h
                    Sheet.FixedRowHeights.Add(r)
                Next
            End Set
        End Property

        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(Sheet, 1, C1, Worksheet.MaxRows, C2, RangeMode.Columns)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Sheet, R1, C1, R2, C2, RangeMode.Rows)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Sheet, R1, C1, R2, C2, RangeMode.Columns)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Select Case Mode
                    Case RangeMode.Rows : Return R2 - R1 + 1
                    Case RangeMode.Columns : Return C2 - C1 + 1
                    ' The result is capped at Integer.MaxValue, whereas Excel's Count raises an
                    ' overflow error for ranges of more cells, such as the whole sheet.
                    Case Else : Return CInt(Math.Min(CLng(R2 - R1 + 1) * CLng(C2 - C1 + 1), Integer.MaxValue))
                End Select
            End Get
        End Property

        ''' <summary>Rows (a Rows range or whole rows) take the height of their contents; otherwise the columns take
        ''' the width of their longest value.</summary>
        Public Sub AutoFit()
            Dim rEnd As Integer, cEnd As Integer
            If Not Bounded(rEnd, cEnd) Then Exit Sub
            If Mode = RangeMode.Rows OrElse (WholeRows AndAlso Not WholeColumns) Then
                For r As Integer = R1 To rEnd
                    Sheet.FixedRowHeights.Remove(r)
                    Sheet.WS.Row(r).Height = ContentHeight(r)
                Next
            Else
                Dim lastRow As Integer = Sheet.LastUsedRow()
                For c As Integer = C1 To cEnd
                    Dim width As Double = 0
                    For r As Integer = 1 To lastRow
                        Dim cell As IXLCell = Sheet.WS.Cell(r, c)
                        If cell.IsMerged() OrElse cell.Value.IsBlank Then Continue For
                        width = Math.Max(width, TextWidth(cell))
                    Next
                    If width > 0 Then Sheet.WS.Column(c).Width = Math.Min(255, width)
                Next
            End If
        End Sub

        Private Shared Function Lines(cell As IXLCell) As String()
            Return cell.GetFormattedString().Replace(vbCrLf, vbLf).Split(ChrW(10))
        End Function

        ''' <summary>Width in characters of the longest line of a cell at its font size (11 points = one character
        ''' per character, bold a tenth wider).</summary>
        Private Shared Function TextWidth(cell As IXLCell) As Double
            Dim longest As Integer = 0
            For Each line As String In Lines(cell)
                longest = Math.Max(longest, line.Length)
            Next
            Dim f As IXLFont = cell.Style.Font
            ' Counts characters instead of measuring the rendered glyphs as Excel's AutoFit does,
            ' so widths differ for wide or narrow letters and proportional fonts.
            Return longest * f.FontSize / 11.0 * If(f.Bold, 1.1, 1.0) + 0.71
        End Function

        ''' <summary>Height in points of a row from its cells' lines, wrapped to the column width where the cell
        ''' wraps its text; 15 points for an empty row.</summary>
        Private Function ContentHeight(r As Integer) As Double
            Dim height As Double = 15
            Dim lastColumn As Integer = Sheet.LastUsedColumn()
            For c As Integer = 1 To lastColumn
                Dim cell As IXLCell = Sheet.WS.Cell(r, c)
                If cell.Value.IsBlank Then Continue For
                Dim f As IXLFont = cell.Style.Font
                Dim count As Integer = 0
                Dim columnWidth As Double = Sheet.WS.Column(c).Width
                For Each line As String In Lines(cell)
                    Dim w As Double = line.Length * f.FontSize / 11.0 * If(f.Bold, 1.1, 1.0) + 0.71
                    count += If(cell.Style.Alignment.WrapText AndAlso columnWidth > 0, Math.Max(1, CInt(Math.Ceiling(w / columnWidth))), 1)
                Next
                height = Math.Max(height, count * f.FontSize * 15.0 / 11.0)
            Next
            Return height
        End Function

        ''' <summary>"$A$1", "$A$4:$I$22", "$A:$I" or "$4:$4".</summary>
        Public ReadOnly Property Address As String
            Get
                If WholeColumns AndAlso Not WholeRows Then Return "$" & ColumnLetters(C1) & ":$" & ColumnLetters(C2)
                If WholeRows AndAlso Not WholeColumns Then Return "$" & R1 & ":$" & R2
                Dim a As String = "$" & ColumnLetters(C1) & "$" & R1
                If R1 = R2 AndAlso C1 = C2 Then Return a
                Return a & ":$" & ColumnLetters(C2) & "$" & R2
            End Get
        End Property

        ''' <summary>xlCellTypeLastCell: the cell at the last used row and last used column of the sheet.</summary>
        Public Function SpecialCells(Type As XlCellType) As Range
            ' Type is ignored, so every kind of special cells gives the last cell; Excel picks
            ' cells by the kind asked for and raises an error when none match.
            Dim r As Integer = Math.Max(1, Sheet.LastUsedRow()), c As Integer = Math.Max(1, Sheet.LastUsedColumn())
            Return New Range(Sheet, r, c, r, c, RangeMode.Cells)
        End Function

        Public Sub BorderAround2(Optional LineStyle As Object = Nothing, Optional Weight As Object = Nothing, Optional ColorIndex As Object = Nothing)
            ' ColorIndex is ignored, and any weight other than xlThick gives a thin line, whereas
            ' Excel also draws hairline and medium weights and applies the colour.
            Dim style As XLBorderStyleValues = Border.ToStyle(If(LineStyle, XlLineStyle.xlContinuous), If(Weight, XlBorderWeight.xlThick))
            XlRange().Style.Border.OutsideBorder = style
        End Sub

        Public ReadOnly Property Borders As Borders
            Get
                Return New Borders(Me)
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(Me)
            End Get
        End Property

        Public Sub Merge()
            XlRange().Merge()
        End Sub

        Friend Function Table() As IXLRange
            Return XlRange()
        End Function

        ''' <summary>The cells left to right, then down; whole rows and columns stop at the used area.</summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim list As New List(Of Range)
            Dim rEnd As Integer, cEnd As Integer
            If Bounded(rEnd, cEnd) Then
                For r As Integer = R1 To rEnd
                    For c As Integer = C1 To cEnd
                        list.Add(New Range(Sheet, r, c, r, c, RangeMode.Cells))
                    Next
                Next
            End If
            Return list.GetEnumerator()
        End Function
    End Class

    Public Class Font
        Private ReadOnly _range As Range

        Friend Sub New(range As Range)
            _range = range
        End Sub

        Public Property Bold As Object
            Get
                Return _range.FirstStyle().Font.Bold
            End Get
            Set(value As Object)
                Dim b As Boolean = CBool(value)
                _range.ApplyStyle(Sub(s) s.Font.Bold = b)
            End Set
        End Property

        ''' <summary>In points.</summary>
        Public Property Size As Object
            Get
                Return _range.FirstStyle().Font.FontSize
            End Get
            Set(value As Object)
                Dim sz As Double = CDbl(value)
                _range.ApplyStyle(Sub(s) s.Font.FontSize = sz)
            End Set
        End Property
    End Class

    Public Class Interior
        Private ReadOnly _range As Range

        Friend Sub New(range As Range)
            _range = range
        End Sub

        ''' <summary>A System.Drawing.Color, or a number read as Excel reads it (red + green·256 + blue·65536).</summary>
        Public WriteOnly Property Color As Object
            Set(value As Object)
                Dim c As XLColor
                If TypeOf value Is System.Drawing.Color Then
                    c = XLColor.FromColor(DirectCast(value, System.Drawing.Color))
                Else
                    Dim n As Integer = CInt(value)
                    c = XLColor.FromArgb(n And &HFF, (n >> 8) And &HFF, (n >> 16) And &HFF)
                End If
                _range.ApplyStyle(Sub(s) s.Fill.BackgroundColor = c)
            End Set
        End Property
    End Class

    Public Class Borders
        Private ReadOnly _range As Range

        Friend Sub New(range As Range)
            _range = range
        End Sub

        Default Public ReadOnly Property Item(Index As XlBordersIndex) As Border
            Get
                Return New Border(_range, Index)
            End Get
        End Property
    End Class

    Public Class Border
        Private ReadOnly _range As Range
        Private ReadOnly _index As XlBordersIndex

        Friend Sub New(range As Range, index As XlBordersIndex)
            _range = range
            _index = index
        End Sub

        Friend Shared Function ToStyle(lineStyle As Object, weight As Object) As XLBorderStyleValues
            Select Case CInt(lineStyle)
                Case XlLineStyle.xlDot : Return XLBorderStyleValues.Dotted
                Case XlLineStyle.xlContinuous
                    Return If(weight IsNot Nothing AndAlso CInt(weight) = XlBorderWeight.xlThick, XLBorderStyleValues.Thick, XLBorderStyleValues.Thin)
                Case Else : Return XLBorderStyleValues.None
            End Select
        End Function

        ''' <summary>The lines between the rows (xlInsideHorizontal) or between the columns (xlInsideVertical)
        ''' of the range.</summary>
        Public WriteOnly Property LineStyle As Object
            Set(value As Object)
                Dim style As XLBorderStyleValues = ToStyle(value, Nothing)
                Dim rng As IXLRange = _range.Table()
                Dim rows As Integer = rng.RowCount(), cols As Integer = rng.ColumnCount()
                ' Only the two inside indexes are told apart: every other index, which Excel takes
                ' as an edge or a diagonal, is drawn here as the inside vertical lines.
                If _index = XlBordersIndex.xlInsideHorizontal Then
                    For r As Integer = 1 To rows - 1
                        rng.Row(r).Style.Border.BottomBorder = style
                        rng.Row(r + 1).Style.Border.TopBorder = style
                    Next
                Else
                    For c As Integer = 1 To cols - 1
                        rng.Column(c).Style.Border.RightBorder = style
                        rng.Column(c + 1).Style.Border.LeftBorder = style
                    Next
                End If
            End Set
        End Property
    End Class

    Public Class ListObjects
        Private ReadOnly _sheet As Worksheet
        ''' <summary>
        ''' Holds only tables added through this object; tables already in an opened file are not
        ''' listed, unlike Excel's ListObjects, which lists every table on the sheet.
        ''' </summary>
        Private ReadOnly _items As New List(Of ListObject)

        Friend Sub New(sheet As Worksheet)
            _sheet = sheet
        End Sub

        ''' <summary>Makes the source range a table whose first row holds the headers (blank headers become
        ''' ColumnN and repeated ones get a number, as in Excel). It is named TableN until renamed.</summary>
        Public Function Add(Optional SourceType As XlListObjectSourceType = XlListObjectSourceType.xlSrcRange, Optional Source As Object = Nothing,
                            Optional LinkSource As Object = Nothing, Optional XlListObjectHasHeaders As XlYesNoGuess = XlYesNoGuess.xlYes) As ListObject
            ' SourceType, LinkSource and XlListObjectHasHeaders are ignored: the first row is
            ' always taken as headers, whatever is passed, whereas Excel can also add a header row
            ' above the data.
            Dim src As Range = DirectCast(Source, Range)
            Dim rng As IXLRange = src.Table()
            Dim seen As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For c As Integer = 1 To rng.ColumnCount()
                Dim cell As IXLCell = rng.Cell(1, c)
                Dim name As String = cell.GetFormattedString()
                If name = "" Then name = "Column" & c
                Dim unique As String = name, n As Integer = 2
                While seen.Contains(unique)
                    unique = name & n
                    n += 1
                End While
                seen.Add(unique)
                If unique <> cell.GetFormattedString() Then cell.Value = unique
            Next
            If rng.RowCount() = 1 Then rng = _sheet.WS.Range(src.R1, src.C1, src.R1 + 1, src.C2)
            _sheet.Book.TableCounter += 1
            Dim t As IXLTable = rng.CreateTable("Table" & _sheet.Book.TableCounter)
            Dim lo As New ListObject(t)
            _items.Add(lo)
            Return lo
        End Function

        Default Public ReadOnly Property Item(Index As Object) As ListObject
            Get
                If TypeOf Index Is String Then
                    For Each lo As ListObject In _items
                        If String.Equals(lo.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return lo
                    Next
                    Throw New COMException("Invalid index.", &H8002000B)
                End If
                ' An index out of range throws ArgumentOutOfRangeException from the list, not the
                ' COMException that Excel raises.
                Return _items(CInt(Index) - 1)
            End Get
        End Property
    End Class

    Public Class ListObject
        Private ReadOnly _table As IXLTable

        Friend Sub New(table As IXLTable)
            _table = table
        End Sub

        Public Property Name As String
            Get
                Return _table.Name
            End Get
            Set(value As String)
                _table.Name = value
            End Set
        End Property

        ''' <summary>A built-in table style by name, e.g. "TableStyleLight15".</summary>
        Public WriteOnly Property TableStyle As Object
            Set(value As Object)
                _table.Theme = XLTableTheme.FromName(CStr(value))
            End Set
        End Property
    End Class

    ''' <summary>The program only sets these. Margins are in points (Application.CentimetersToPoints).</summary>
    Public Class PageSetup
        Private ReadOnly _sheet As Worksheet
        Private _fitWide As Object = 1, _fitTall As Object = 1, _zoom As Object = 100

        Friend Sub New(sheet As Worksheet)
            _sheet = sheet
        End Sub

        Private ReadOnly Property PS As IXLPageSetup
            Get
                Return _sheet.WS.PageSetup
            End Get
        End Property

        Public WriteOnly Property PrintArea As String
            Set(value As String)
                PS.PrintAreas.Clear()
                If value <> "" Then PS.PrintAreas.Add(value.Replace("$", ""))
            End Set
        End Property

        ''' <summary>Zoom = False makes the sheet print FitToPagesWide pages wide and FitToPagesTall tall (False: as
        ''' many as needed).</summary>
        Public WriteOnly Property Zoom As Object
            Set(value As Object)
                _zoom = value
                ApplyScaling()
            End Set
        End Property

        Public WriteOnly Property FitToPagesWide As Object
            Set(value As Object)
                _fitWide = value
                ApplyScaling()
            End Set
        End Property

        Public WriteOnly Property FitToPagesTall As Object
            Set(value As Object)
                _fitTall = value
                ApplyScaling()
            End Set
        End Property

        Private Sub ApplyScaling()
            If TypeOf _zoom Is Boolean AndAlso Not CBool(_zoom) Then
                PS.FitToPages(PageCount(_fitWide), PageCount(_fitTall))
            ElseIf Not TypeOf _zoom Is Boolean Then
                PS.Scale = CInt(_zoom)
            End If
        End Sub

        Private Shared Function PageCount(v As Object) As Integer
            If TypeOf v Is Boolean Then Return If(CBool(v), 1, 0)
            Return CInt(v)
        End Function

        ''' <summary>"1:3" repeats rows 1 to 3 at the top of every printed page.</summary>
        Public WriteOnly Property PrintTitleRows As String
            Set(value As String)
                ' An empty string leaves any earlier title rows in place, whereas Excel clears
                ' them; PrintTitleColumns behaves the same way.
                If value <> "" Then
                    Dim p() As String = value.Replace("$", "").Split(":"c)
                    PS.SetRowsToRepeatAtTop(CInt(p(0)), CInt(p(p.Length - 1)))
                End If
            End Set
        End Property

        Public WriteOnly Property PrintTitleColumns As String
            Set(value As String)
                If value <> "" Then
                    Dim p() As String = value.Replace("$", "").Split(":"c)
                    PS.SetColumnsToRepeatAtLeft(p(0), p(p.Length - 1))
                End If
            End Set
        End Property

        Private Shared Sub SetText(item As IXLHFItem, value As String)
            item.Clear()
            If value <> "" Then item.AddText(value)
        End Sub

        Public WriteOnly Property LeftHeader As String
            Set(value As String)
                SetText(PS.Header.Left, value)
            End Set
        End Property

        Public WriteOnly Property CenterHeader As String
            Set(value As String)
                SetText(PS.Header.Center, value)
            End Set
        End Property

        Public WriteOnly Property RightHeader As String
            Set(value As String)
                SetText(PS.Header.Right, value)
            End Set
        End Property

        Public WriteOnly Property LeftFooter As String
            Set(value As String)
                SetText(PS.Footer.Left, value)
            End Set
        End Property

        Public WriteOnly Property CenterFooter As String
            Set(value As String)
                SetText(PS.Footer.Center, value)
            End Set
        End Property

        Public WriteOnly Property RightFooter As String
            Set(value As String)
                SetText(PS.Footer.Right, value)
            End Set
        End Property

        Public WriteOnly Property LeftMargin As Double
            Set(value As Double)
                PS.Margins.Left = value / 72
            End Set
        End Property

        Public WriteOnly Property RightMargin As Double
            Set(value As Double)
                PS.Margins.Right = value / 72
            End Set
        End Property

        Public WriteOnly Property TopMargin As Double
            Set(value As Double)
                PS.Margins.Top = value / 72
            End Set
        End Property

        Public WriteOnly Property BottomMargin As Double
            Set(value As Double)
                PS.Margins.Bottom = value / 72
            End Set
        End Property

        Public WriteOnly Property HeaderMargin As Double
            Set(value As Double)
                PS.Margins.Header = value / 72
            End Set
        End Property

        Public WriteOnly Property FooterMargin As Double
            Set(value As Double)
                PS.Margins.Footer = value / 72
            End Set
        End Property

        Public WriteOnly Property CenterHorizontally As Boolean
            Set(value As Boolean)
                PS.CenterHorizontally = value
            End Set
        End Property

        Public WriteOnly Property Orientation As XlPageOrientation
            Set(value As XlPageOrientation)
                ' Any value other than xlLandscape is ignored, so a sheet once set to landscape
                ' cannot be switched back to portrait; PaperSize likewise applies only A4.
                If value = XlPageOrientation.xlLandscape Then PS.PageOrientation = Global.ClosedXML.Excel.XLPageOrientation.Landscape
            End Set
        End Property

        Public WriteOnly Property PaperSize As XlPaperSize
            Set(value As XlPaperSize)
                If value = XlPaperSize.xlPaperA4 Then PS.PaperSize = Global.ClosedXML.Excel.XLPaperSize.A4Paper
            End Set
        End Property
    End Class

    Public Enum Constants
        xlCenter = -4108
        xlLeft = -4131
        xlRight = -4152
        xlColor1 = 7
    End Enum

    Public Enum XlYesNoGuess
        xlYes = 1
    End Enum

    Public Enum XlListObjectSourceType
        xlSrcRange = 1
    End Enum

    Public Enum XlCellType
        xlCellTypeLastCell = 11
    End Enum

    Public Enum XlLineStyle
        xlContinuous = 1
        xlDot = -4118
    End Enum

    Public Enum XlBorderWeight
        xlThick = 4
    End Enum

    Public Enum XlColorIndex
        xlColorIndexAutomatic = -4105
    End Enum

    Public Enum XlBordersIndex
        xlInsideVertical = 11
        xlInsideHorizontal = 12
    End Enum

    Public Enum XlPageOrientation
        xlLandscape = 2
    End Enum

    Public Enum XlPaperSize
        xlPaperA4 = 9
    End Enum
End Namespace
