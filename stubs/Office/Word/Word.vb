' Stand-in for Microsoft Word's interop assembly (Microsoft.Office.Interop.Word): plain classes with only the types,
' members and enum values that Melvirel calls. There is no Word on this machine: a document is held in memory as
' paragraphs and tables (with their character positions, as Word counts them: one per character, one per paragraph
' mark, one per end-of-cell and end-of-row mark) and saved as .docx through DocumentFormat.OpenXml with its text,
' paragraphs, tables, header and footer. A document made from a template (Documents.Add(path)) is the template's
' own package, in which Bookmarks(name).Range.Text writes the text at the bookmark.
Imports System.IO
Imports System.Runtime.InteropServices
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports W = DocumentFormat.OpenXml.Wordprocessing

Namespace Microsoft.Office.Interop.Word

    <ProgId("Word.Application")>
    Public Class Application
        Private ReadOnly _documents As Documents

        Public Sub New()
            _documents = New Documents(Me)
        End Sub

        Public ReadOnly Property Documents As Documents
            Get
                Return _documents
            End Get
        End Property

        ''' <summary>The document added last that is still open.</summary>
        Public ReadOnly Property ActiveDocument As Document
            Get
                If _documents.Items.Count = 0 Then Throw New COMException("This command is not available because no document is open.", &H800A1098)
                Return _documents.Items(_documents.Items.Count - 1)
            End Get
        End Property

        ''' <summary>
        ''' Visible is only stored and read back here; no window is shown, unlike Word, where
        ''' setting it to True makes the application window appear.
        ''' </summary>
        Public Property Visible As Boolean

        Public Function CentimetersToPoints(Centimeters As Single) As Single
            Return CSng(Centimeters * 72.0 / 2.54)
        End Function

        ''' <summary>Closes every document without saving it.</summary>
        Public Sub Quit(Optional SaveChanges As Object = Nothing)
            ' SaveChanges is not read: every open document is closed without saving. In Word, Quit
            ' saves, discards or prompts according to SaveChanges.
            For Each d As Document In _documents.Items.ToArray()
                d.Close(False)
            Next
        End Sub
    End Class

    Public Class Documents
        Friend ReadOnly Items As New List(Of Document)
        Private ReadOnly _app As Application

        Friend Sub New(app As Application)
            _app = app
        End Sub

        ''' <summary>A new blank document, or one made from the template file (.dotx/.docx) at Template.</summary>
        Public Function Add(Optional Template As Object = Nothing) As Document
            Dim d As Document
            ' The template's path must name an existing file, and its bytes become the new
            ' document's package. Word's optional NewTemplate, DocumentType and Visible arguments
            ' are not accepted here.
            If Template Is Nothing OrElse TypeOf Template Is System.Reflection.Missing OrElse CStr(Template) = "" Then
                d = New Document(_app)
            Else
                Dim path As String = Document.LocalPath(CStr(Template))
                If Not File.Exists(path) Then Throw New COMException("This file could not be found. (" & CStr(Template) & ")", &H800A141F)
                d = New Document(_app, File.ReadAllBytes(path))
            End If
            Items.Add(d)
            Return d
        End Function
    End Class

    Public Class Document
        Friend ReadOnly App As Application
        Friend ReadOnly Body As New WContainer()
        Friend ReadOnly HeaderStory As New WContainer()
        Friend ReadOnly FooterStory As New WContainer()
        ''' <summary>Counts changes to the structure, so the position lists of the stories can be kept until the
        ''' next change.</summary>
        Friend Version As Integer = 0
        Friend PageWidth As Single = 595.3F, PageHeight As Single = 841.9F
        Friend MarginTop As Single = 72, MarginBottom As Single = 72, MarginLeft As Single = 72, MarginRight As Single = 72
        Friend Landscape As Boolean = False
        ''' <summary>Only for a document made from a template: the template's package, changed in memory.</summary>
        Friend Package As WordprocessingDocument
        Private ReadOnly _packageStream As MemoryStream
        Private ReadOnly _pageSetup As PageSetup
        Private ReadOnly _tables As Tables
        Private ReadOnly _listTemplates As ListTemplates

        Friend Sub New(app As Application)
            Me.App = app
            For Each s As WContainer In {Body, HeaderStory, FooterStory}
                s.Doc = Me
                s.Blocks.Add(New WPara() With {.Parent = s})
            Next
            _pageSetup = New PageSetup(Me)
            _tables = New Tables(Me)
            _listTemplates = New ListTemplates()
        End Sub

        Friend Sub New(app As Application, template As Byte())
            Me.New(app)
            _packageStream = New MemoryStream()
            _packageStream.Write(template, 0, template.Length)
            _packageStream.Position = 0
            Package = WordprocessingDocument.Open(_packageStream, True)
        End Sub

        Friend Shared Function LocalPath(p As String) As String
            If Path.DirectorySeparatorChar <> "\"c Then p = p.Replace("\"c, Path.DirectorySeparatorChar)
            Return p
        End Function

        Friend Sub Touch()
            Version += 1
        End Sub

        Private Sub RequireModel()
            ' Content, Paragraphs, Tables, Sections and ComputeStatistics throw for a document
            ' made from a template, so only its bookmarks can be changed here. Word lets any
            ' document be edited, whatever it was made from.
            If Package IsNot Nothing Then Throw New NotSupportedException("Only bookmarks can be changed in a document made from a template.")
        End Sub

        Public ReadOnly Property Content As Global.Microsoft.Office.Interop.Word.Range
            Get
                RequireModel()
                Return New Global.Microsoft.Office.Interop.Word.Range(Body, 0, Body.Units().Count)
            End Get
        End Property

        Public ReadOnly Property Paragraphs As Paragraphs
            Get
                RequireModel()
                Return New Paragraphs(Body)
            End Get
        End Property

        Public ReadOnly Property Tables As Tables
            Get
                RequireModel()
                Return _tables
            End Get
        End Property

        Public ReadOnly Property Sections As Sections
            Get
                RequireModel()
                Return New Sections(Me)
            End Get
        End Property

        Public ReadOnly Property PageSetup As PageSetup
            Get
                Return _pageSetup
            End Get
        End Property

        Public ReadOnly Property ListTemplates As ListTemplates
            Get
                Return _listTemplates
            End Get
        End Property

        Public ReadOnly Property Bookmarks As Bookmarks
            Get
                If Package Is Nothing Then Return New Bookmarks(Nothing)
                Return New Bookmarks(Package)
            End Get
        End Property

        ''' <summary>wdStatisticPages: the number of pages the body fills, from the lines of its paragraphs and the
        ''' rows of its tables at their font sizes and the page's text area.</summary>
        Public Function ComputeStatistics(Statistic As WdStatistic) As Integer
            ' Statistic is not read: the result is always a page count, estimated from half the
            ' font size per character, 1.32 times the size per line and 36 points per tab. Word
            ' returns real layout pages, and words, lines or characters for the other statistics.
            ' For example, 100 characters at 11 points on a portrait page with the default margins
            ' (451.3 points of text width) make 2 lines, 2 × 11 × 1.32 + 8 = 37.04 points high.
            RequireModel()
            Dim textWidth As Single = PageWidth - MarginLeft - MarginRight
            Dim textHeight As Single = PageHeight - MarginTop - MarginBottom
            Dim pages As Integer = 1
            Dim used As Single = 0
            For Each b As WBlock In Body.Blocks
                Dim heights As New List(Of Single)
                If TypeOf b Is WPara Then
                    heights.Add(ParaHeight(DirectCast(b, WPara), textWidth))
                Else
                    For Each row As WRow In DirectCast(b, WTable).Rows
                        Dim h As Single = row.Height
                        For Each cell As WCell In row.Cells
                            Dim ch As Single = 0
                            For Each p As WPara In cell.Blocks
                                ch += ParaHeight(p, System.Math.Max(10, cell.Width - 10.8F))
                            Next
                            h = System.Math.Max(h, ch)
                        Next
                        heights.Add(h)
                    Next
                End If
                For Each h As Single In heights
                    If used + h > textHeight AndAlso used > 0 Then
                        pages += 1
                        used = 0
                    End If
                    used += h
                Next
            Next
            Return pages
        End Function

        Private Shared Function ParaHeight(p As WPara, width As Single) As Single
            Dim size As Single = p.MarkFont.Size
            For Each c As WChar In p.Chars
                size = System.Math.Max(size, c.Font.Size)
            Next
            Dim avail As Single = System.Math.Max(10, width - p.Format.LeftIndent)
            Dim lines As Integer = 1
            Dim lineWidth As Single = 0
            For Each c As WChar In p.Chars
                If c.Ch = vbTab Then
                    lineWidth += 36
                ElseIf c.Ch = ChrW(11) Then
                    lines += 1 : lineWidth = 0
                Else
                    lineWidth += c.Font.Size * 0.5F
                End If
                If lineWidth > avail Then lines += 1 : lineWidth = 0
            Next
            Return lines * size * 1.32F + p.Format.SpaceAfter
        End Function

        Public Sub SaveAs2(FileName As Object)
            SaveAs(FileName)
        End Sub

        ''' <summary>
        ''' FileName is the only argument: whatever its extension, the file is written as a .docx
        ''' package, and a template document is turned into a plain document before it is copied
        ''' out. Word's SaveAs takes a FileFormat argument and saves in the format it names.
        ''' </summary>
        Public Sub SaveAs(FileName As Object)
            Dim path As String = LocalPath(CStr(FileName))
            If Package IsNot Nothing Then
                Package.Save()
                Package.ChangeDocumentType(WordprocessingDocumentType.Document)
                Using copy As OpenXmlPackage = Package.Clone(path, True)
                End Using
            Else
                DocxWriter.Write(Me, path)
            End If
        End Sub

        ''' <summary>
        ''' SaveChanges is not read: the document is closed without saving and its package is
        ''' released. In Word, Close saves, discards or prompts according to SaveChanges.
        ''' </summary>
        Public Sub Close(Optional SaveChanges As Object = Nothing)
            If Package IsNot Nothing Then
                Package.Dispose()
                Package = Nothing
            End If
            App.Documents.Items.Remove(Me)
        End Sub
    End Class

    Public Class PageSetup
        Private ReadOnly _doc As Document

        Friend Sub New(doc As Document)
            _doc = doc
        End Sub

        ' Margins are in points (Application.CentimetersToPoints).
        Public Property TopMargin As Single
            Get
                Return _doc.MarginTop
            End Get
            Set(value As Single)
                _doc.MarginTop = value
            End Set
        End Property

        Public Property BottomMargin As Single
            Get
                Return _doc.MarginBottom
            End Get
            Set(value As Single)
                _doc.MarginBottom = value
            End Set
        End Property

        Public Property LeftMargin As Single
            Get
                Return _doc.MarginLeft
            End Get
            Set(value As Single)
                _doc.MarginLeft = value
            End Set
        End Property

        Public Property RightMargin As Single
            Get
                Return _doc.MarginRight
            End Get
            Set(value As Single)
                _doc.MarginRight = value
            End Set
        End Property

        ''' <summary>Turning the page swaps its width and height.</summary>
        Public Property Orientation As WdOrientation
            Get
                Return If(_doc.Landscape, WdOrientation.wdOrientLandscape, CType(0, WdOrientation))
            End Get
            Set(value As WdOrientation)
                Dim landscape As Boolean = (value = WdOrientation.wdOrientLandscape)
                If landscape <> _doc.Landscape Then
                    Dim w As Single = _doc.PageWidth
                    _doc.PageWidth = _doc.PageHeight
                    _doc.PageHeight = w
                    _doc.Landscape = landscape
                End If
            End Set
        End Property
    End Class

    Public Class Sections
        Private ReadOnly _doc As Document

        Friend Sub New(doc As Document)
            _doc = doc
        End Sub

        ''' <summary>A document here has one section.</summary>
        Default Public ReadOnly Property Item(Index As Integer) As Section
            Get
                If Index <> 1 Then Throw New COMException("The requested member of the collection does not exist.", &H800A1735)
                Return New Section(_doc)
            End Get
        End Property
    End Class

    Public Class Section
        Private ReadOnly _doc As Document

        Friend Sub New(doc As Document)
            _doc = doc
        End Sub

        Public ReadOnly Property Headers As HeadersFooters
            Get
                Return New HeadersFooters(_doc.HeaderStory)
            End Get
        End Property

        Public ReadOnly Property Footers As HeadersFooters
            Get
                Return New HeadersFooters(_doc.FooterStory)
            End Get
        End Property
    End Class

    Public Class HeadersFooters
        Private ReadOnly _story As WContainer

        Friend Sub New(story As WContainer)
            _story = story
        End Sub

        ''' <summary>Only the primary header or footer is kept (wdHeaderFooterPrimary).</summary>
        Default Public ReadOnly Property Item(Index As WdHeaderFooterIndex) As HeaderFooter
            Get
                ' Index is not read, so first-page and even-page headers or footers return the
                ' same primary story here instead of three distinct ones, as in Word.
                Return New HeaderFooter(_story)
            End Get
        End Property
    End Class

    Public Class HeaderFooter
        Private ReadOnly _story As WContainer

        Friend Sub New(story As WContainer)
            _story = story
        End Sub

        Public ReadOnly Property Range As Global.Microsoft.Office.Interop.Word.Range
            Get
                Return New Global.Microsoft.Office.Interop.Word.Range(_story, 0, _story.Units().Count)
            End Get
        End Property
    End Class

    Public Class Paragraphs
        Private ReadOnly _story As WContainer

        Friend Sub New(story As WContainer)
            _story = story
        End Sub

        ''' <summary>Every paragraph of the story in order, those in table cells included.</summary>
        Private Function All() As List(Of WPara)
            Dim list As New List(Of WPara)
            For Each u As WUnit In _story.Units()
                If u.Kind = UnitKind.Mark OrElse u.Kind = UnitKind.CellEnd Then list.Add(u.Para)
            Next
            Return list
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return All().Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Integer) As Paragraph
            Get
                Dim list As List(Of WPara) = All()
                If Index < 1 OrElse Index > list.Count Then Throw New COMException("The requested member of the collection does not exist.", &H800A1735)
                Return New Paragraph(list(Index - 1))
            End Get
        End Property

        ''' <summary>A new paragraph at the end of the document. As in Word, the empty paragraph that ends the
        ''' document (after InsertParagraphAfter, or below a table) is the one given, so text set on it stays one
        ''' paragraph.</summary>
        Public Function Add(Optional Range As Object = Nothing) As Paragraph
            ' The Range argument is not read: the paragraph always goes at the end of the story.
            ' In Word, Paragraphs.Add(Range) puts the new paragraph before the given range.
            Dim last As WBlock = _story.Blocks(_story.Blocks.Count - 1)
            Dim lp As WPara = TryCast(last, WPara)
            If lp IsNot Nothing AndAlso lp.Chars.Count = 0 Then Return New Paragraph(lp)
            Dim np As New WPara() With {.Parent = _story}
            If lp IsNot Nothing Then
                np.Format = lp.Format.Clone()
                np.MarkFont = lp.MarkFont.Clone()
            End If
            _story.Blocks.Add(np)
            _story.Doc.Touch()
            Return New Paragraph(np)
        End Function
    End Class

    Public Class Paragraph
        Friend ReadOnly Para As WPara

        Friend Sub New(p As WPara)
            Para = p
        End Sub

        ''' <summary>The paragraph's text and its mark.</summary>
        Public ReadOnly Property Range As Global.Microsoft.Office.Interop.Word.Range
            Get
                Dim story As WContainer = Para.Story()
                Dim units As List(Of WUnit) = story.Units()
                Dim first As Integer = -1
                For i As Integer = 0 To units.Count - 1
                    If units(i).Para Is Para Then
                        If first < 0 Then first = i
                        If units(i).Kind <> UnitKind.Ch Then Return New Global.Microsoft.Office.Interop.Word.Range(story, first, i + 1)
                    End If
                Next
                Throw New COMException("The object has been deleted.", &H800A16F6)
            End Get
        End Property

        Public ReadOnly Property Format As ParagraphFormat
            Get
                Return New ParagraphFormat(Function() New List(Of WPara) From {Para})
            End Get
        End Property
    End Class

    Public Class Range
        Friend ReadOnly Story As WContainer
        Private _start As Integer, _end As Integer
        ''' <summary>Set for the range of a bookmark in a document made from a template.</summary>
        Friend BookmarkStart As W.BookmarkStart

        Friend Sub New(story As WContainer, start As Integer, [end] As Integer)
            Me.Story = story
            _start = start
            _end = [end]
        End Sub

        Friend ReadOnly Property Doc As Document
            Get
                Return Story.Doc
            End Get
        End Property

        Public Property Start As Integer
            Get
                Return _start
            End Get
            Set(value As Integer)
                _start = System.Math.Max(0, value)
                If _end < _start Then _end = _start
            End Set
        End Property

        Public Property [End] As Integer
            Get
                Return _end
            End Get
            Set(value As Integer)
                _end = System.Math.Max(0, value)
                If _start > _end Then _start = _end
            End Set
        End Property

        Public Sub SetRange(Start As Integer, [End] As Integer)
            _start = System.Math.Max(0, System.Math.Min(Start, [End]))
            _end = System.Math.Max(Start, [End])
        End Sub

        ''' <summary>The characters of the range; a paragraph mark reads as vbCr and an end-of-cell or end-of-row
        ''' mark as vbCr &amp; Chr(7). Setting it replaces them (the mark that ends a cell or the document stays);
        ''' a range that held a whole cell still holds it afterwards.</summary>
        Public Property Text As String
            Get
                If BookmarkStart IsNot Nothing Then Return Bookmarks.GetText(BookmarkStart)
                Dim units As List(Of WUnit) = Story.Units()
                Dim sb As New System.Text.StringBuilder()
                For i As Integer = _start To System.Math.Min(_end, units.Count) - 1
                    Dim u As WUnit = units(i)
                    Select Case u.Kind
                        Case UnitKind.Ch : sb.Append(u.Para.Chars(u.Index).Ch)
                        Case UnitKind.Mark : sb.Append(vbCr)
                        Case Else : sb.Append(vbCr & ChrW(7))
                    End Select
                Next
                Return sb.ToString()
            End Get
            Set(value As String)
                If BookmarkStart IsNot Nothing Then
                    Bookmarks.SetText(BookmarkStart, value)
                    Exit Property
                End If
                Dim units As List(Of WUnit) = Story.Units()
                Dim wholeCell As Boolean = _end > _start AndAlso _end <= units.Count AndAlso units(_end - 1).Kind = UnitKind.CellEnd
                Ops.Delete(Story, _start, _end)
                Dim n As Integer = Ops.Insert(Story, _start, If(value, ""))
                _end = _start + n + If(wholeCell, 1, 0)
            End Set
        End Property

        Public Sub InsertAfter(Text As String)
            _end += Ops.Insert(Story, _end, If(Text, ""))
        End Sub

        ''' <summary>A paragraph mark after the range: a new empty paragraph after the paragraph the range ends
        ''' with, or the paragraph split where the range ends. The range takes in the new mark.</summary>
        Public Sub InsertParagraphAfter()
            Dim units As List(Of WUnit) = Story.Units()
            If _end > _start AndAlso _end <= units.Count AndAlso units(_end - 1).Kind <> UnitKind.Ch AndAlso units(_end - 1).Kind <> UnitKind.RowEnd Then
                Dim p As WPara = units(_end - 1).Para
                Ops.Split(p, p.Chars.Count)
            Else
                Dim u As WUnit = units(System.Math.Min(_end, units.Count - 1))
                If u.Kind = UnitKind.RowEnd Then Exit Sub
                Ops.Split(u.Para, If(u.Kind = UnitKind.Ch, u.Index, u.Para.Chars.Count))
            End If
            _end += 1
        End Sub

        ''' <summary>A paragraph mark before the range: a new empty paragraph before the paragraph the range starts
        ''' in (or that paragraph split where the range starts). The range takes in the new paragraph.</summary>
        Public Sub InsertParagraphBefore()
            Dim units As List(Of WUnit) = Story.Units()
            Dim u As WUnit = units(System.Math.Min(_start, units.Count - 1))
            If u.Kind = UnitKind.RowEnd Then Exit Sub
            Dim k As Integer = If(u.Kind = UnitKind.Ch, u.Index, u.Para.Chars.Count)
            If k = 0 Then
                Dim b As New WPara() With {.Parent = u.Para.Parent, .Format = u.Para.Format.Clone(), .MarkFont = u.Para.MarkFont.Clone()}
                u.Para.Parent.Blocks.Insert(u.Para.Parent.Blocks.IndexOf(u.Para), b)
                Story.Doc.Touch()
            Else
                Ops.Split(u.Para, k)
            End If
            _end += 1
        End Sub

        Public Sub Delete()
            Ops.Delete(Story, _start, _end)
            _end = _start
        End Sub

        Public Sub Collapse(Optional Direction As WdCollapseDirection = WdCollapseDirection.wdCollapseStart)
            If Direction = WdCollapseDirection.wdCollapseEnd Then _start = _end Else _end = _start
        End Sub

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Function() Ops.FontsIn(Story, _start, _end))
            End Get
        End Property

        Public Property Bold As Integer
            Get
                Return Font.Bold
            End Get
            Set(value As Integer)
                Font.Bold = value
            End Set
        End Property

        Public ReadOnly Property ParagraphFormat As ParagraphFormat
            Get
                Return New ParagraphFormat(Function() Ops.ParasIn(Story, _start, _end))
            End Get
        End Property

        Public ReadOnly Property ListFormat As ListFormat
            Get
                Return New ListFormat(Function() Ops.ParasIn(Story, _start, _end))
            End Get
        End Property

        Public ReadOnly Property Paragraphs As Paragraphs
            Get
                Return New Paragraphs(Story)
            End Get
        End Property

        Public ReadOnly Property Cells As Cells
            Get
                Return New Cells(Ops.CellsIn(Story, _start, _end))
            End Get
        End Property

        Public ReadOnly Property Borders As Borders
            Get
                Return New Borders(Nothing, Ops.CellsIn(Story, _start, _end))
            End Get
        End Property

        Public ReadOnly Property Shading As Shading
            Get
                Return New Shading(Ops.CellsIn(Story, _start, _end))
            End Get
        End Property

        Public ReadOnly Property Characters As Characters
            Get
                Return New Characters(Me)
            End Get
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(Me)
            End Get
        End Property
    End Class

    Public Class Characters
        Private ReadOnly _range As Range

        Friend Sub New(range As Range)
            _range = range
        End Sub

        Public ReadOnly Property Last As Range
            Get
                Return New Range(_range.Story, System.Math.Max(0, _range.End - 1), _range.End)
            End Get
        End Property
    End Class

    Public Class Fields
        Private ReadOnly _owner As Range

        Friend Sub New(owner As Range)
            _owner = owner
        End Sub

        ''' <summary>Puts a field (wdFieldPage, wdFieldNumPages) right after the given range. The program passes the
        ''' last character of the text it has just written, which it means to keep, so the field goes after it; the
        ''' range whose Fields this is grows to take the field in when it ended there.</summary>
        Public Sub Add(Range As Range, [Type] As WdFieldType)
            ' Word's Fields.Add replaces the range it is given when that range is not collapsed;
            ' here the range keeps its text, and a one-character placeholder holding the field is
            ' inserted at its end.
            Dim pos As Integer = Range.End
            Ops.InsertField(_owner.Story, pos, [Type])
            If _owner.End >= pos Then _owner.End = _owner.End + 1
        End Sub
    End Class

    Public Class Font
        Private ReadOnly _targets As Func(Of List(Of WFont))

        Friend Sub New(targets As Func(Of List(Of WFont)))
            _targets = targets
        End Sub

        Private Function First() As WFont
            Dim t As List(Of WFont) = _targets()
            ' Getters read the first font the range holds, or a fresh default font (11 points, not
            ' bold) for an empty range. Word reports wdUndefined (9999999) when the range mixes
            ' formats.
            Return If(t.Count > 0, t(0), New WFont())
        End Function

        ''' <summary>0 for not bold; any other number (1, True) for bold.</summary>
        Public Property Bold As Integer
            Get
                Return If(First().Bold, -1, 0)
            End Get
            Set(value As Integer)
                ' Any nonzero value sets bold, so wdToggle (9999998) makes the text bold here
                ' instead of flipping it as in Word.
                For Each f As WFont In _targets()
                    f.Bold = (value <> 0)
                Next
            End Set
        End Property

        ''' <summary>In points.</summary>
        Public Property Size As Single
            Get
                Return First().Size
            End Get
            Set(value As Single)
                For Each f As WFont In _targets()
                    f.Size = value
                Next
            End Set
        End Property

        Public Property Underline As WdUnderline
            Get
                Return First().Underline
            End Get
            Set(value As WdUnderline)
                For Each f As WFont In _targets()
                    f.Underline = value
                Next
            End Set
        End Property
    End Class

    Public Class ParagraphFormat
        Private ReadOnly _paras As Func(Of List(Of WPara))

        Friend Sub New(paras As Func(Of List(Of WPara)))
            _paras = paras
        End Sub

        Public Property Alignment As WdParagraphAlignment
            Get
                Dim l As List(Of WPara) = _paras()
                ' As with Font, a range of paragraphs with mixed formatting reports its first
                ' paragraph's value here; Word gives wdUndefined (9999999). An empty paragraph
                ' list gives left alignment.
                Return If(l.Count > 0, l(0).Format.Alignment, WdParagraphAlignment.wdAlignParagraphLeft)
            End Get
            Set(value As WdParagraphAlignment)
                For Each p As WPara In _paras()
                    p.Format.Alignment = value
                Next
            End Set
        End Property

        ''' <summary>In points.</summary>
        Public Property SpaceAfter As Single
            Get
                Dim l As List(Of WPara) = _paras()
                Return If(l.Count > 0, l(0).Format.SpaceAfter, 0)
            End Get
            Set(value As Single)
                For Each p As WPara In _paras()
                    p.Format.SpaceAfter = value
                Next
            End Set
        End Property

        ''' <summary>In points.</summary>
        Public Property LeftIndent As Single
            Get
                Dim l As List(Of WPara) = _paras()
                Return If(l.Count > 0, l(0).Format.LeftIndent, 0)
            End Get
            Set(value As Single)
                For Each p As WPara In _paras()
                    p.Format.LeftIndent = value
                Next
            End Set
        End Property

        Public ReadOnly Property TabStops As TabStops
            Get
                Return New TabStops(_paras)
            End Get
        End Property
    End Class

    Public Class TabStops
        Private ReadOnly _paras As Func(Of List(Of WPara))

        Friend Sub New(paras As Func(Of List(Of WPara)))
            _paras = paras
        End Sub

        ''' <summary>A tab stop at Position points; one already there is replaced.</summary>
        Public Sub Add(Position As Single, Optional Alignment As WdTabAlignment = WdTabAlignment.wdAlignTabLeft, Optional Leader As WdTabLeader = WdTabLeader.wdTabLeaderSpaces)
            For Each p As WPara In _paras()
                p.Format.Tabs.RemoveAll(Function(t) System.Math.Abs(t.Position - Position) < 0.01)
                p.Format.Tabs.Add(New WTab With {.Position = Position, .Alignment = Alignment, .Leader = Leader})
            Next
        End Sub
    End Class

    Public Class ListFormat
        Private ReadOnly _paras As Func(Of List(Of WPara))

        Friend Sub New(paras As Func(Of List(Of WPara)))
            _paras = paras
        End Sub

        Public Sub ApplyListTemplate(ListTemplate As ListTemplate)
            For Each p As WPara In _paras()
                p.Format.List = ListTemplate
                p.Format.ListLevel = 1
            Next
        End Sub

        Public ReadOnly Property ListTemplate As ListTemplate
            Get
                Dim l As List(Of WPara) = _paras()
                Return If(l.Count > 0, l(0).Format.List, Nothing)
            End Get
        End Property

        Public Property ListLevelNumber As Integer
            Get
                Dim l As List(Of WPara) = _paras()
                Return If(l.Count > 0, l(0).Format.ListLevel, 1)
            End Get
            Set(value As Integer)
                For Each p As WPara In _paras()
                    p.Format.ListLevel = value
                Next
            End Set
        End Property

        Public Sub RemoveNumbers()
            For Each p As WPara In _paras()
                p.Format.List = Nothing
            Next
        End Sub
    End Class

    Public Class ListTemplates
        Friend Sub New()
        End Sub

        ''' <summary>
        ''' OutlineNumbered and Name are not read, and the new template is not kept in this
        ''' collection. Word adds it to the document's ListTemplates.
        ''' </summary>
        Public Function Add(Optional OutlineNumbered As Object = Nothing, Optional Name As Object = Nothing) As ListTemplate
            Return New ListTemplate()
        End Function
    End Class

    Public Class ListTemplate
        Private ReadOnly _levels As New ListLevels()

        Public ReadOnly Property ListLevels As ListLevels
            Get
                Return _levels
            End Get
        End Property
    End Class

    Public Class ListLevels
        Private ReadOnly _items As New Dictionary(Of Integer, ListLevel)

        Default Public ReadOnly Property Item(Index As Integer) As ListLevel
            Get
                ' Any index creates its level on first use. Word's ListLevels has exactly nine
                ' levels and throws for an index outside 1 to 9.
                Dim l As ListLevel = Nothing
                If Not _items.TryGetValue(Index, l) Then
                    l = New ListLevel()
                    _items.Add(Index, l)
                End If
                Return l
            End Get
        End Property
    End Class

    ''' <summary>How the number of a list paragraph is written: NumberFormat with "%1" standing for the number in
    ''' NumberStyle, then TrailingCharacter, at NumberPosition points, the text at TextPosition.</summary>
    Public Class ListLevel
        Friend ReadOnly NumberFont As New WFont() With {.Size = 0}
        Public Property NumberFormat As String = "%1."
        Public Property TrailingCharacter As WdTrailingCharacter = WdTrailingCharacter.wdTrailingTab
        Public Property NumberStyle As WdListNumberStyle = 0
        Public Property NumberPosition As Single = 0
        Public Property Alignment As WdListLevelAlignment = WdListLevelAlignment.wdListLevelAlignLeft
        Public Property TextPosition As Single = 18
        Public Property TabPosition As Single = 18
        Public Property ResetOnHigher As Integer = 0
        Public Property StartAt As Integer = 1
        Public Property LinkedStyle As String = ""

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Function() New List(Of WFont) From {NumberFont})
            End Get
        End Property

        Friend Function NumberText(n As Integer) As String
            Dim number As String
            If NumberStyle = WdListNumberStyle.wdListNumberStyleUppercaseGreek Then
                Const letters As String = "ΑΒΓΔΕΖΗΘΙΚΛΜΝΞΟΠΡΣΤΥΦΧΨΩ"
                number = New String(letters((n - 1) Mod letters.Length), (n - 1) \ letters.Length + 1)
            Else
                ' Every number style other than uppercase Greek is written as decimal digits here,
                ' so Word's roman and letter styles come out as 1, 2, 3.
                number = n.ToString()
            End If
            Return NumberFormat.Replace("%1", number)
        End Function
    End Class

    Public Class Tables
        Private ReadOnly _doc As Document

        Friend Sub New(doc As Document)
            _doc = doc
        End Sub

        ''' <summary>A table of NumRows × NumColumns cells, as wide as the page's text and bordered, put before the
        ''' paragraph the range ends in (that paragraph stays below the table, as Word keeps one after every table).
        ''' The cells start with that paragraph's formatting.</summary>
        Public Function Add(Range As Range, NumRows As Integer, NumColumns As Integer) As Table
            Dim units As List(Of WUnit) = Range.Story.Units()
            ' The table is put before the paragraph that holds the range's last position, and the
            ' range's text stays. Word's Tables.Add replaces a range that is not collapsed, and it
            ' also accepts DefaultTableBehavior and AutoFitBehavior, which this stub does not.
            Dim u As WUnit = units(System.Math.Max(0, System.Math.Min(If(Range.End > Range.Start, Range.End - 1, Range.Start), units.Count - 1)))
            ' A range in a table cell or at a row end throws here, while Word allows tables nested
            ' inside cells.
            If u.Kind = UnitKind.RowEnd OrElse TypeOf u.Para.Parent Is WCell Then Throw New COMException("A table cannot be added inside a table here.", &H800A1066)
            Dim p As WPara = u.Para
            Dim wt As New WTable() With {.Parent = p.Parent}
            Dim width As Single = (_doc.PageWidth - _doc.MarginLeft - _doc.MarginRight) / NumColumns
            For r As Integer = 1 To NumRows
                Dim row As New WRow() With {.Table = wt}
                For c As Integer = 1 To NumColumns
                    Dim cell As New WCell() With {.Row = row, .Width = width, .Doc = _doc}
                    cell.Blocks.Add(New WPara() With {.Parent = cell, .Format = p.Format.Clone(), .MarkFont = p.MarkFont.Clone()})
                    DirectCast(cell.Blocks(0), WPara).Format.List = Nothing
                    row.Cells.Add(cell)
                Next
                wt.Rows.Add(row)
            Next
            For Each t As WdBorderType In {WdBorderType.wdBorderTop, WdBorderType.wdBorderLeft, WdBorderType.wdBorderBottom, WdBorderType.wdBorderRight,
                                            WdBorderType.wdBorderHorizontal, WdBorderType.wdBorderVertical}
                wt.Borders(t) = New WBorder()
            Next
            p.Parent.Blocks.Insert(p.Parent.Blocks.IndexOf(p), wt)
            _doc.Touch()
            Return New Table(wt)
        End Function
    End Class

    Public Class Table
        Friend ReadOnly T As WTable

        Friend Sub New(t As WTable)
            Me.T = t
        End Sub

        ''' <summary>Row and Column count from 1; after a merge the merged cell is one cell of its row.</summary>
        Public Function Cell(Row As Integer, Column As Integer) As Cell
            If Row < 1 OrElse Row > T.Rows.Count OrElse Column < 1 OrElse Column > T.Rows(Row - 1).Cells.Count Then
                Throw New COMException("The requested member of the collection does not exist.", &H800A1735)
            End If
            Return New Cell(T.Rows(Row - 1).Cells(Column - 1))
        End Function

        Public ReadOnly Property Rows As Rows
            Get
                Return New Rows(T)
            End Get
        End Property

        Public ReadOnly Property Columns As Columns
            Get
                Return New Columns(T)
            End Get
        End Property

        Public ReadOnly Property Borders As Borders
            Get
                Return New Borders(T, Nothing)
            End Get
        End Property

        Public ReadOnly Property Range As Global.Microsoft.Office.Interop.Word.Range
            Get
                Dim story As WContainer = T.Parent
                Dim units As List(Of WUnit) = story.Units()
                Dim first As Integer = -1, last As Integer = -1
                For i As Integer = 0 To units.Count - 1
                    If Ops.TableOf(units(i)) Is T Then
                        If first < 0 Then first = i
                        last = i
                    End If
                Next
                Return New Global.Microsoft.Office.Interop.Word.Range(story, first, last + 1)
            End Get
        End Property
    End Class

    Public Class Rows
        Private ReadOnly _table As WTable

        Friend Sub New(table As WTable)
            _table = table
        End Sub

        Default Public ReadOnly Property Item(Index As Integer) As Row
            Get
                ' The index is not checked: outside 1 to the row count, the list throws
                ' ArgumentOutOfRangeException rather than the COMException Word raises.
                Return New Row(_table.Rows(Index - 1))
            End Get
        End Property
    End Class

    Public Class Row
        Private ReadOnly _row As WRow

        Friend Sub New(row As WRow)
            _row = row
        End Sub

        ''' <summary>The least height of the row, in points.</summary>
        Public Property Height As Single
            Get
                Return _row.Height
            End Get
            Set(value As Single)
                _row.Height = value
            End Set
        End Property

        Public ReadOnly Property Cells As Cells
            Get
                Return New Cells(New List(Of WCell)(_row.Cells))
            End Get
        End Property
    End Class

    Public Class Columns
        Implements IEnumerable

        Private ReadOnly _table As WTable

        Friend Sub New(table As WTable)
            _table = table
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _table.Rows.Max(Function(r) r.Cells.Count)
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Integer) As Column
            Get
                ' The index is not checked here: a column past the widest row reads a width of 0,
                ' and setting its width changes nothing. Word throws for a column that does not
                ' exist.
                Return New Column(_table, Index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim list As New List(Of Column)
            For i As Integer = 1 To Count
                list.Add(New Column(_table, i))
            Next
            Return list.GetEnumerator()
        End Function
    End Class

    Public Class Column
        Private ReadOnly _table As WTable
        Private ReadOnly _index As Integer

        Friend Sub New(table As WTable, index As Integer)
            _table = table
            _index = index
        End Sub

        ''' <summary>In points: the width of the column's cell in the first row that has one; setting it sets the
        ''' cell of every row.</summary>
        Public Property Width As Single
            Get
                For Each r As WRow In _table.Rows
                    If r.Cells.Count >= _index Then Return r.Cells(_index - 1).Width
                Next
                Return 0
            End Get
            Set(value As Single)
                For Each r As WRow In _table.Rows
                    If r.Cells.Count >= _index Then r.Cells(_index - 1).Width = value
                Next
            End Set
        End Property
    End Class

    Public Class Cells
        Implements IEnumerable

        Private ReadOnly _cells As List(Of WCell)

        Friend Sub New(cells As List(Of WCell))
            _cells = cells
        End Sub

        Public WriteOnly Property VerticalAlignment As WdCellVerticalAlignment
            Set(value As WdCellVerticalAlignment)
                For Each c As WCell In _cells
                    c.VAlign = value
                Next
            End Set
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _cells.Select(Function(c) New Cell(c)).ToList().GetEnumerator()
        End Function
    End Class

    Public Class Cell
        Friend ReadOnly C As WCell

        Friend Sub New(c As WCell)
            Me.C = c
        End Sub

        ''' <summary>The cell's text and its end-of-cell mark.</summary>
        Public ReadOnly Property Range As Global.Microsoft.Office.Interop.Word.Range
            Get
                Dim story As WContainer = C.Row.Table.Parent
                Dim units As List(Of WUnit) = story.Units()
                Dim first As Integer = -1
                For i As Integer = 0 To units.Count - 1
                    If units(i).Para IsNot Nothing AndAlso units(i).Para.Parent Is C Then
                        If first < 0 Then first = i
                        If units(i).Kind = UnitKind.CellEnd Then Return New Global.Microsoft.Office.Interop.Word.Range(story, first, i + 1)
                    End If
                Next
                Throw New COMException("The object has been deleted.", &H800A16F6)
            End Get
        End Property

        ''' <summary>In points.</summary>
        Public Property Width As Single
            Get
                Return C.Width
            End Get
            Set(value As Single)
                C.Width = value
            End Set
        End Property

        ''' <summary>Merges the cells of this row from this cell to MergeTo into this cell: its width and columns
        ''' add up, and the text of the others follows its own.</summary>
        Public Sub Merge(MergeTo As Cell)
            Dim row As WRow = C.Row
            If MergeTo.C.Row IsNot row Then Throw New COMException("Cells can be merged here only along a row.", &H800A17EC)
            Dim a As Integer = row.Cells.IndexOf(C), b As Integer = row.Cells.IndexOf(MergeTo.C)
            Dim group As List(Of WCell) = row.Cells.GetRange(System.Math.Min(a, b), System.Math.Abs(a - b) + 1)
            Dim paras As New List(Of WBlock)
            For Each cell As WCell In group
                For Each blk As WBlock In cell.Blocks
                    Dim empty As Boolean = cell.Blocks.Count = 1 AndAlso DirectCast(blk, WPara).Chars.Count = 0
                    If cell Is C OrElse Not empty Then paras.Add(blk)
                Next
                If cell IsNot C Then
                    C.Width += cell.Width
                    C.Span += cell.Span
                    row.Cells.Remove(cell)
                End If
            Next
            C.Blocks.Clear()
            For Each blk As WBlock In paras
                blk.Parent = C
                C.Blocks.Add(blk)
            Next
            C.Doc.Touch()
        End Sub
    End Class

    Public Class Borders
        Private ReadOnly _table As WTable
        Private ReadOnly _cells As List(Of WCell)

        Friend Sub New(table As WTable, cells As List(Of WCell))
            _table = table
            _cells = cells
        End Sub

        ''' <summary>The four outer lines of the table (or of each cell).</summary>
        Public WriteOnly Property OutsideLineStyle As WdLineStyle
            Set(value As WdLineStyle)
                For Each t As WdBorderType In {WdBorderType.wdBorderTop, WdBorderType.wdBorderLeft, WdBorderType.wdBorderBottom, WdBorderType.wdBorderRight}
                    Item(t).LineStyle = value
                Next
            End Set
        End Property

        ''' <summary>The lines between the rows and between the columns of the table.</summary>
        Public WriteOnly Property InsideLineStyle As WdLineStyle
            Set(value As WdLineStyle)
                Item(WdBorderType.wdBorderHorizontal).LineStyle = value
                Item(WdBorderType.wdBorderVertical).LineStyle = value
            End Set
        End Property

        Default Public ReadOnly Property Item(Index As WdBorderType) As Border
            Get
                Dim list As New List(Of WBorder)
                If _table IsNot Nothing Then
                    If Not _table.Borders.ContainsKey(Index) Then _table.Borders(Index) = New WBorder() With {.Style = WdLineStyle.wdLineStyleNone}
                    list.Add(_table.Borders(Index))
                Else
                    For Each c As WCell In _cells
                        If Not c.Borders.ContainsKey(Index) Then c.Borders(Index) = New WBorder()
                        list.Add(c.Borders(Index))
                    Next
                End If
                Return New Border(list)
            End Get
        End Property
    End Class

    Public Class Border
        Private ReadOnly _targets As List(Of WBorder)

        Friend Sub New(targets As List(Of WBorder))
            _targets = targets
        End Sub

        Public WriteOnly Property LineStyle As WdLineStyle
            Set(value As WdLineStyle)
                For Each b As WBorder In _targets
                    b.Style = value
                Next
            End Set
        End Property

        Public WriteOnly Property LineWidth As WdLineWidth
            Set(value As WdLineWidth)
                For Each b As WBorder In _targets
                    b.Width = value
                Next
            End Set
        End Property

        Public WriteOnly Property Color As WdColor
            Set(value As WdColor)
                For Each b As WBorder In _targets
                    b.Color = value
                Next
            End Set
        End Property
    End Class

    Public Class Shading
        Private ReadOnly _cells As List(Of WCell)

        Friend Sub New(cells As List(Of WCell))
            _cells = cells
        End Sub

        Public WriteOnly Property BackgroundPatternColor As WdColor
            Set(value As WdColor)
                For Each c As WCell In _cells
                    c.Shading = value
                Next
            End Set
        End Property
    End Class

    Public Class Bookmarks
        Private ReadOnly _package As WordprocessingDocument

        Friend Sub New(package As WordprocessingDocument)
            _package = package
        End Sub

        Default Public ReadOnly Property Item(Index As Object) As Bookmark
            Get
                If _package IsNot Nothing Then
                    Dim roots As New List(Of OpenXmlElement) From {_package.MainDocumentPart.Document}
                    roots.AddRange(_package.MainDocumentPart.HeaderParts.Select(Function(h) DirectCast(h.Header, OpenXmlElement)))
                    roots.AddRange(_package.MainDocumentPart.FooterParts.Select(Function(f) DirectCast(f.Footer, OpenXmlElement)))
                    For Each root As OpenXmlElement In roots
                        For Each bs As W.BookmarkStart In root.Descendants(Of W.BookmarkStart)()
                            If String.Equals(bs.Name?.Value, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return New Bookmark(bs)
                        Next
                    Next
                End If
                Throw New COMException("The requested member of the collection does not exist.", &H800A1735)
            End Get
        End Property

        ''' <summary>The runs after the bookmark's start up to its end, in the start's paragraph.</summary>
        Private Shared Function RunsOf(bs As W.BookmarkStart) As List(Of W.Run)
            Dim runs As New List(Of W.Run)
            Dim e As OpenXmlElement = bs.NextSibling()
            While e IsNot Nothing
                If TypeOf e Is W.BookmarkEnd AndAlso DirectCast(e, W.BookmarkEnd).Id?.Value = bs.Id?.Value Then Exit While
                If TypeOf e Is W.Run Then runs.Add(DirectCast(e, W.Run))
                e = e.NextSibling()
            End While
            Return runs
        End Function

        Friend Shared Function GetText(bs As W.BookmarkStart) As String
            Return String.Concat(RunsOf(bs).Select(Function(r) r.InnerText))
        End Function

        ''' <summary>Replaces what the bookmark holds with one run of the text, in the look of the first run it
        ''' held (or of the run that follows it).</summary>
        Friend Shared Sub SetText(bs As W.BookmarkStart, value As String)
            Dim runs As List(Of W.Run) = RunsOf(bs)
            Dim model As W.Run = If(runs.FirstOrDefault(), bs.ElementsAfter().OfType(Of W.Run)().FirstOrDefault())
            For Each r As W.Run In runs
                r.Remove()
            Next
            ' The BookmarkStart stays in place and the new run goes right after it, before the
            ' BookmarkEnd, so the bookmark still encloses the text. In Word, setting Range.Text on
            ' a bookmark that held text deletes the bookmark.
            Dim run As New W.Run()
            If model?.RunProperties IsNot Nothing Then run.RunProperties = DirectCast(model.RunProperties.CloneNode(True), W.RunProperties)
            run.AppendChild(New W.Text(If(value, "")) With {.Space = SpaceProcessingModeValues.Preserve})
            bs.InsertAfterSelf(run)
        End Sub
    End Class

    Public Class Bookmark
        Private ReadOnly _start As W.BookmarkStart

        Friend Sub New(start As W.BookmarkStart)
            _start = start
        End Sub

        Public ReadOnly Property Range As Global.Microsoft.Office.Interop.Word.Range
            Get
                ' Only Text works on this range. Start and End stay 0, and members that read its
                ' story (Font, Paragraphs, InsertAfter and the like) fail on the missing story. In
                ' Word, a bookmark's range is an ordinary range of the document.
                Return New Global.Microsoft.Office.Interop.Word.Range(Nothing, 0, 0) With {.BookmarkStart = _start}
            End Get
        End Property
    End Class

    Public Enum WdParagraphAlignment
        wdAlignParagraphLeft = 0
        wdAlignParagraphCenter = 1
        wdAlignParagraphRight = 2
        wdAlignParagraphJustify = 3
    End Enum

    Public Enum WdLineStyle
        wdLineStyleNone = 0
        wdLineStyleSingle = 1
        wdLineStyleDot = 2
        wdLineStyleDouble = 7
    End Enum

    Public Enum WdColor
        wdColorBlack = 0
        wdColorGray25 = 12632256
    End Enum

    ''' <summary>In eighths of a point.</summary>
    Public Enum WdLineWidth
        wdLineWidth050pt = 4
    End Enum

    Public Enum WdBorderType
        wdBorderTop = -1
        wdBorderLeft = -2
        wdBorderBottom = -3
        wdBorderRight = -4
        wdBorderHorizontal = -5
        wdBorderVertical = -6
    End Enum

    Public Enum WdUnderline
        wdUnderlineNone = 0
        wdUnderlineSingle = 1
    End Enum

    Public Enum WdHeaderFooterIndex
        wdHeaderFooterPrimary = 1
    End Enum

    Public Enum WdFieldType
        wdFieldNumPages = 26
        wdFieldPage = 33
    End Enum

    Public Enum WdOrientation
        wdOrientLandscape = 1
    End Enum

    Public Enum WdCellVerticalAlignment
        wdCellAlignVerticalCenter = 1
    End Enum

    Public Enum WdCollapseDirection
        wdCollapseEnd = 0
        wdCollapseStart = 1
    End Enum

    Public Enum WdTabAlignment
        wdAlignTabLeft = 0
        wdAlignTabRight = 2
    End Enum

    Public Enum WdTabLeader
        wdTabLeaderSpaces = 0
        wdTabLeaderDots = 1
    End Enum

    Public Enum WdStatistic
        wdStatisticPages = 2
    End Enum

    Public Enum WdTrailingCharacter
        wdTrailingTab = 0
    End Enum

    Public Enum WdListNumberStyle
        wdListNumberStyleUppercaseGreek = 61
    End Enum

    Public Enum WdListLevelAlignment
        wdListLevelAlignLeft = 0
    End Enum

    ' ---------------------------------------------------------------------------------------------------------------
    ' The document model: stories (body, header, footer) of paragraphs and tables, and the positions in them.
    ' ---------------------------------------------------------------------------------------------------------------

    Friend Class WFont
        Public Bold As Boolean = False
        Public Size As Single = 11
        Public Underline As WdUnderline = WdUnderline.wdUnderlineNone

        Public Function Clone() As WFont
            Return DirectCast(MemberwiseClone(), WFont)
        End Function
    End Class

    Friend Class WChar
        Public Ch As Char
        Public Font As WFont
        ''' <summary>0 for text; otherwise the field (PAGE, NUMPAGES) that this position holds.</summary>
        Public Field As WdFieldType = 0
    End Class

    Friend Class WTab
        Public Position As Single
        Public Alignment As WdTabAlignment
        Public Leader As WdTabLeader
    End Class

    Friend Class WParaFormat
        Public Alignment As WdParagraphAlignment = WdParagraphAlignment.wdAlignParagraphLeft
        Public SpaceAfter As Single = 8
        Public LeftIndent As Single = 0
        Public Tabs As New List(Of WTab)
        Public List As ListTemplate
        Public ListLevel As Integer = 1

        Public Function Clone() As WParaFormat
            Dim c As WParaFormat = DirectCast(MemberwiseClone(), WParaFormat)
            c.Tabs = New List(Of WTab)(Tabs)
            Return c
        End Function
    End Class

    Friend MustInherit Class WBlock
        Public Parent As WContainer
    End Class

    ''' <summary>A story (body, header, footer) or a table cell: paragraphs, and in a story tables.</summary>
    Friend Class WContainer
        Public Doc As Document
        Public ReadOnly Blocks As New List(Of WBlock)
        Private _units As List(Of WUnit)
        Private _version As Integer = -1

        ''' <summary>Every position of the story in order (kept until the document's structure changes).</summary>
        Public Function Units() As List(Of WUnit)
            If _units Is Nothing OrElse _version <> Doc.Version Then
                _units = New List(Of WUnit)
                AddUnits(Me, _units)
                _version = Doc.Version
            End If
            Return _units
        End Function

        Private Shared Sub AddUnits(container As WContainer, list As List(Of WUnit))
            For i As Integer = 0 To container.Blocks.Count - 1
                Dim b As WBlock = container.Blocks(i)
                If TypeOf b Is WPara Then
                    Dim p As WPara = DirectCast(b, WPara)
                    For k As Integer = 0 To p.Chars.Count - 1
                        list.Add(New WUnit(UnitKind.Ch, p, k, Nothing))
                    Next
                    Dim endsCell As Boolean = TypeOf container Is WCell AndAlso i = container.Blocks.Count - 1
                    list.Add(New WUnit(If(endsCell, UnitKind.CellEnd, UnitKind.Mark), p, p.Chars.Count, Nothing))
                Else
                    For Each row As WRow In DirectCast(b, WTable).Rows
                        For Each cell As WCell In row.Cells
                            AddUnits(cell, list)
                        Next
                        list.Add(New WUnit(UnitKind.RowEnd, Nothing, -1, row))
                    Next
                End If
            Next
        End Sub
    End Class

    Friend Class WPara
        Inherits WBlock
        Public ReadOnly Chars As New List(Of WChar)
        Public Format As New WParaFormat()
        ''' <summary>The font of the paragraph mark, which text typed into an empty paragraph takes.</summary>
        Public MarkFont As New WFont()

        ''' <summary>The story the paragraph is in (for a paragraph in a cell, the table's story).</summary>
        Public Function Story() As WContainer
            Dim c As WContainer = Parent
            If TypeOf c Is WCell Then c = DirectCast(c, WCell).Row.Table.Parent
            Return c
        End Function
    End Class

    Friend Class WBorder
        Public Style As WdLineStyle = WdLineStyle.wdLineStyleSingle
        Public Width As WdLineWidth = WdLineWidth.wdLineWidth050pt
        Public Color As WdColor = CType(-16777216, WdColor) ' automatic
    End Class

    Friend Class WTable
        Inherits WBlock
        Public ReadOnly Rows As New List(Of WRow)
        Public ReadOnly Borders As New Dictionary(Of WdBorderType, WBorder)
    End Class

    Friend Class WRow
        Public Table As WTable
        Public ReadOnly Cells As New List(Of WCell)
        ''' <summary>Least height in points; 0 for the height of the contents.</summary>
        Public Height As Single = 0
    End Class

    Friend Class WCell
        Inherits WContainer
        Public Row As WRow
        Public Width As Single
        Public Span As Integer = 1
        Public VAlign As WdCellVerticalAlignment = 0
        Public Shading As WdColor = CType(-16777216, WdColor) ' none
        Public ReadOnly Borders As New Dictionary(Of WdBorderType, WBorder)
    End Class

    Friend Enum UnitKind
        Ch
        Mark
        CellEnd
        RowEnd
    End Enum

    Friend Structure WUnit
        Public Kind As UnitKind
        Public Para As WPara
        Public Index As Integer
        Public Row As WRow

        Public Sub New(kind As UnitKind, para As WPara, index As Integer, row As WRow)
            Me.Kind = kind
            Me.Para = para
            Me.Index = index
            Me.Row = row
        End Sub
    End Structure

    ''' <summary>Changes to a story by position, as Word makes them.</summary>
    Friend Module Ops

        Public Function TableOf(u As WUnit) As WTable
            If u.Kind = UnitKind.RowEnd Then Return u.Row.Table
            If TypeOf u.Para.Parent Is WCell Then Return DirectCast(u.Para.Parent, WCell).Row.Table
            Return Nothing
        End Function

        ''' <summary>Splits p before its k-th character: p keeps the characters before and a paragraph after it,
        ''' formatted as p, takes the rest.</summary>
        Public Function Split(p As WPara, k As Integer) As WPara
            Dim n As New WPara() With {.Parent = p.Parent, .Format = p.Format.Clone(), .MarkFont = p.MarkFont.Clone()}
            n.Chars.AddRange(p.Chars.GetRange(k, p.Chars.Count - k))
            p.Chars.RemoveRange(k, p.Chars.Count - k)
            p.Parent.Blocks.Insert(p.Parent.Blocks.IndexOf(p) + 1, n)
            p.Story().Doc.Touch()
            Return n
        End Function

        ''' <summary>Deletes the positions a to b: characters go; a paragraph mark goes when a paragraph follows it
        ''' in the same story or cell (the two become one, formatted as the second); a mark that ends a cell, a row
        ''' or the story stays; an empty paragraph before a table goes; a table wholly in the range goes.</summary>
        Public Sub Delete(story As WContainer, a As Integer, b As Integer)
            Dim units As List(Of WUnit) = story.Units()
            b = System.Math.Min(b, units.Count)
            If b <= a Then Exit Sub
            Dim whole As New HashSet(Of WTable)
            For Each blk As WBlock In story.Blocks
                Dim wt As WTable = TryCast(blk, WTable)
                If wt Is Nothing Then Continue For
                Dim first As Integer = -1, last As Integer = -1
                For i As Integer = 0 To units.Count - 1
                    If TableOf(units(i)) Is wt Then
                        If first < 0 Then first = i
                        last = i
                    End If
                Next
                If first >= a AndAlso last < b Then whole.Add(wt)
            Next
            For i As Integer = b - 1 To a Step -1
                Dim u As WUnit = units(i)
                If u.Kind = UnitKind.Ch AndAlso Not whole.Contains(TableOf(u)) Then u.Para.Chars.RemoveAt(u.Index)
            Next
            For Each wt As WTable In whole
                story.Blocks.Remove(wt)
            Next
            For i As Integer = b - 1 To a Step -1
                Dim u As WUnit = units(i)
                If u.Kind <> UnitKind.Mark OrElse whole.Contains(TableOf(u)) Then Continue For
                Dim p As WPara = u.Para
                Dim blocks As List(Of WBlock) = p.Parent.Blocks
                Dim idx As Integer = blocks.IndexOf(p)
                If idx < 0 OrElse idx = blocks.Count - 1 Then Continue For
                Dim nextPara As WPara = TryCast(blocks(idx + 1), WPara)
                If nextPara IsNot Nothing Then
                    nextPara.Chars.InsertRange(0, p.Chars)
                    blocks.RemoveAt(idx)
                ElseIf p.Chars.Count = 0 Then
                    blocks.RemoveAt(idx)
                End If
            Next
            story.Doc.Touch()
        End Sub

        ''' <summary>Where position pos is: the paragraph and the index in it before which text goes.</summary>
        Private Sub Locate(story As WContainer, pos As Integer, ByRef p As WPara, ByRef k As Integer)
            Dim units As List(Of WUnit) = story.Units()
            Dim u As WUnit = units(System.Math.Max(0, System.Math.Min(pos, units.Count - 1)))
            If u.Kind = UnitKind.RowEnd Then
                Dim lastCell As WCell = u.Row.Cells(u.Row.Cells.Count - 1)
                p = DirectCast(lastCell.Blocks(lastCell.Blocks.Count - 1), WPara)
                k = p.Chars.Count
            Else
                p = u.Para
                k = If(u.Kind = UnitKind.Ch, u.Index, p.Chars.Count)
            End If
        End Sub

        ''' <summary>Inserts text before position pos in the look of the character before it (or after it, or of
        ''' the paragraph mark). A line break (vbCr, vbLf or both) starts a new paragraph. Returns the number of
        ''' positions added.</summary>
        Public Function Insert(story As WContainer, pos As Integer, text As String) As Integer
            text = text.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr)
            If text = "" Then Return 0
            Dim p As WPara = Nothing, k As Integer
            Locate(story, pos, p, k)
            Dim model As WFont = If(k > 0, p.Chars(k - 1).Font, If(k < p.Chars.Count, p.Chars(k).Font, p.MarkFont))
            For Each ch As Char In text
                If ch = vbCr Then
                    p = Split(p, k)
                    k = 0
                Else
                    p.Chars.Insert(k, New WChar() With {.Ch = ch, .Font = model.Clone()})
                    k += 1
                End If
            Next
            story.Doc.Touch()
            Return text.Length
        End Function

        Public Sub InsertField(story As WContainer, pos As Integer, type As WdFieldType)
            Dim p As WPara = Nothing, k As Integer
            Locate(story, pos, p, k)
            Dim model As WFont = If(k > 0, p.Chars(k - 1).Font, If(k < p.Chars.Count, p.Chars(k).Font, p.MarkFont))
            p.Chars.Insert(k, New WChar() With {.Ch = "#"c, .Font = model.Clone(), .Field = type})
            story.Doc.Touch()
        End Sub

        ''' <summary>The fonts of the characters and marks from a to b (none for an empty range).</summary>
        Public Function FontsIn(story As WContainer, a As Integer, b As Integer) As List(Of WFont)
            Dim units As List(Of WUnit) = story.Units()
            Dim list As New List(Of WFont)
            For i As Integer = a To System.Math.Min(b, units.Count) - 1
                Dim u As WUnit = units(i)
                Select Case u.Kind
                    Case UnitKind.Ch : list.Add(u.Para.Chars(u.Index).Font)
                    Case UnitKind.Mark, UnitKind.CellEnd : list.Add(u.Para.MarkFont)
                End Select
            Next
            Return list
        End Function

        ''' <summary>The paragraphs that the positions a to b touch (at least the one at a).</summary>
        Public Function ParasIn(story As WContainer, a As Integer, b As Integer) As List(Of WPara)
            Dim units As List(Of WUnit) = story.Units()
            Dim list As New List(Of WPara)
            For i As Integer = System.Math.Min(a, units.Count - 1) To System.Math.Min(System.Math.Max(b, a + 1), units.Count) - 1
                Dim u As WUnit = units(i)
                If u.Para IsNot Nothing AndAlso Not list.Contains(u.Para) Then list.Add(u.Para)
            Next
            Return list
        End Function

        ''' <summary>The table cells that the positions a to b touch.</summary>
        Public Function CellsIn(story As WContainer, a As Integer, b As Integer) As List(Of WCell)
            Dim list As New List(Of WCell)
            For Each p As WPara In ParasIn(story, a, b)
                Dim c As WCell = TryCast(p.Parent, WCell)
                If c IsNot Nothing AndAlso Not list.Contains(c) Then list.Add(c)
            Next
            Return list
        End Function
    End Module

    ''' <summary>Writes a document of the model as .docx.</summary>
    Friend Module DocxWriter

        Private Function Twips(points As Single) As Integer
            Return CInt(System.Math.Round(points * 20))
        End Function

        Private Function ColorHex(c As WdColor) As String
            If CInt(c) = -16777216 Then Return "auto"
            Dim v As Integer = CInt(c)
            Return String.Format("{0:X2}{1:X2}{2:X2}", v And &HFF, (v >> 8) And &HFF, (v >> 16) And &HFF)
        End Function

        Public Sub Write(d As Document, path As String)
            Using pkg As WordprocessingDocument = WordprocessingDocument.Create(path, WordprocessingDocumentType.Document)
                Dim main As MainDocumentPart = pkg.AddMainDocumentPart()
                Dim styles As StyleDefinitionsPart = main.AddNewPart(Of StyleDefinitionsPart)()
                styles.Styles = New W.Styles(New W.DocDefaults(
                    New W.RunPropertiesDefault(New W.RunPropertiesBaseStyle(
                        New W.RunFonts() With {.Ascii = "Calibri", .HighAnsi = "Calibri", .ComplexScript = "Calibri", .EastAsia = "Calibri"},
                        New W.FontSize() With {.Val = "22"}, New W.Languages() With {.Val = "el-GR"})),
                    New W.ParagraphPropertiesDefault(New W.ParagraphPropertiesBaseStyle(
                        New W.SpacingBetweenLines() With {.After = "160", .Line = "259", .LineRule = W.LineSpacingRuleValues.Auto}))))
                Dim counters As New Dictionary(Of ListTemplate, Integer)
                Dim body As New W.Body()
                WriteBlocks(d.Body, body, counters)
                Dim sect As New W.SectionProperties()
                If HasContent(d.HeaderStory) Then
                    Dim hp As HeaderPart = main.AddNewPart(Of HeaderPart)()
                    hp.Header = New W.Header()
                    WriteBlocks(d.HeaderStory, hp.Header, counters)
                    sect.Append(New W.HeaderReference() With {.Type = W.HeaderFooterValues.Default, .Id = main.GetIdOfPart(hp)})
                End If
                If HasContent(d.FooterStory) Then
                    Dim fp As FooterPart = main.AddNewPart(Of FooterPart)()
                    fp.Footer = New W.Footer()
                    WriteBlocks(d.FooterStory, fp.Footer, counters)
                    sect.Append(New W.FooterReference() With {.Type = W.HeaderFooterValues.Default, .Id = main.GetIdOfPart(fp)})
                End If
                Dim size As New W.PageSize() With {.Width = CUInt(Twips(d.PageWidth)), .Height = CUInt(Twips(d.PageHeight))}
                If d.Landscape Then size.Orient = W.PageOrientationValues.Landscape
                sect.Append(size)
                sect.Append(New W.PageMargin() With {.Top = Twips(d.MarginTop), .Bottom = Twips(d.MarginBottom),
                            .Left = CUInt(Twips(d.MarginLeft)), .Right = CUInt(Twips(d.MarginRight)), .Header = 708UI, .Footer = 708UI, .Gutter = 0UI})
                body.Append(sect)
                main.Document = New W.Document(body)
                main.Document.Save()
            End Using
        End Sub

        Private Function HasContent(story As WContainer) As Boolean
            Return story.Blocks.Count > 1 OrElse DirectCast(story.Blocks(0), WPara).Chars.Count > 0
        End Function

        Private Sub WriteBlocks(container As WContainer, target As OpenXmlElement, counters As Dictionary(Of ListTemplate, Integer))
            For Each b As WBlock In container.Blocks
                If TypeOf b Is WPara Then
                    target.Append(WriteParagraph(DirectCast(b, WPara), counters))
                Else
                    target.Append(WriteTable(DirectCast(b, WTable), counters))
                End If
            Next
        End Sub

        Private Function RunProps(f As WFont) As W.RunProperties
            Dim rp As New W.RunProperties()
            If f.Bold Then rp.Append(New W.Bold())
            rp.Append(New W.FontSize() With {.Val = CInt(System.Math.Round(f.Size * 2)).ToString()})
            If f.Underline = WdUnderline.wdUnderlineSingle Then rp.Append(New W.Underline() With {.Val = W.UnderlineValues.Single})
            Return rp
        End Function

        Private Function SameFont(a As WFont, b As WFont) As Boolean
            Return a.Bold = b.Bold AndAlso a.Size = b.Size AndAlso a.Underline = b.Underline
        End Function

        Private Function WriteParagraph(p As WPara, counters As Dictionary(Of ListTemplate, Integer)) As W.Paragraph
            Dim wp As New W.Paragraph()
            Dim ppr As New W.ParagraphProperties()
            Dim lvl As ListLevel = If(p.Format.List Is Nothing, Nothing, p.Format.List.ListLevels(System.Math.Max(1, p.Format.ListLevel)))
            Dim tabs As New List(Of WTab)(p.Format.Tabs)
            If lvl IsNot Nothing Then tabs.Add(New WTab With {.Position = lvl.TabPosition, .Alignment = WdTabAlignment.wdAlignTabLeft})
            If tabs.Count > 0 Then
                Dim wtabs As New W.Tabs()
                For Each t As WTab In tabs.OrderBy(Function(x) x.Position)
                    wtabs.Append(New W.TabStop() With {
                        .Val = If(t.Alignment = WdTabAlignment.wdAlignTabRight, W.TabStopValues.Right, W.TabStopValues.Left),
                        .Leader = If(t.Leader = WdTabLeader.wdTabLeaderDots, W.TabStopLeaderCharValues.Dot, W.TabStopLeaderCharValues.None),
                        .Position = Twips(t.Position)})
                Next
                ppr.Append(wtabs)
            End If
            ppr.Append(New W.SpacingBetweenLines() With {.After = Twips(p.Format.SpaceAfter).ToString()})
            If lvl IsNot Nothing Then
                ppr.Append(New W.Indentation() With {.Left = Twips(lvl.TextPosition).ToString(), .Hanging = Twips(System.Math.Max(0, lvl.TextPosition - lvl.NumberPosition)).ToString()})
            ElseIf p.Format.LeftIndent <> 0 Then
                ppr.Append(New W.Indentation() With {.Left = Twips(p.Format.LeftIndent).ToString()})
            End If
            Dim jc As W.JustificationValues
            Select Case p.Format.Alignment
                Case WdParagraphAlignment.wdAlignParagraphCenter : jc = W.JustificationValues.Center
                Case WdParagraphAlignment.wdAlignParagraphRight : jc = W.JustificationValues.Right
                Case WdParagraphAlignment.wdAlignParagraphJustify : jc = W.JustificationValues.Both
                Case Else : jc = W.JustificationValues.Left
            End Select
            ppr.Append(New W.Justification() With {.Val = jc})
            Dim markProps As W.RunProperties = RunProps(p.MarkFont)
            ppr.Append(New W.ParagraphMarkRunProperties(markProps.ChildElements.Select(Function(e) e.CloneNode(True))))
            wp.Append(ppr)

            ' A list paragraph starts with its number, written out (e.g. "Α." and a tab), in the level's font.
            If lvl IsNot Nothing Then
                Dim n As Integer = 0
                If Not counters.TryGetValue(p.Format.List, n) Then n = lvl.StartAt - 1
                n += 1
                counters(p.Format.List) = n
                Dim nf As WFont = If(p.Chars.Count > 0, p.Chars(0).Font, p.MarkFont).Clone()
                If lvl.NumberFont.Bold Then nf.Bold = True
                nf.Underline = WdUnderline.wdUnderlineNone
                Dim numRun As New W.Run(RunProps(nf), New W.Text(lvl.NumberText(n)) With {.Space = SpaceProcessingModeValues.Preserve})
                If lvl.TrailingCharacter = WdTrailingCharacter.wdTrailingTab Then numRun.Append(New W.TabChar())
                wp.Append(numRun)
            End If

            Dim i As Integer = 0
            While i < p.Chars.Count
                Dim c As WChar = p.Chars(i)
                If c.Field <> 0 Then
                    Dim instr As String = If(c.Field = WdFieldType.wdFieldPage, " PAGE ", " NUMPAGES ")
                    wp.Append(New W.SimpleField(New W.Run(RunProps(c.Font), New W.Text("1"))) With {.Instruction = instr})
                    i += 1
                    Continue While
                End If
                Dim run As New W.Run(RunProps(c.Font))
                Dim sb As New System.Text.StringBuilder()
                Dim j As Integer = i
                While j < p.Chars.Count AndAlso p.Chars(j).Field = 0 AndAlso SameFont(p.Chars(j).Font, c.Font)
                    Dim ch As Char = p.Chars(j).Ch
                    If ch = vbTab OrElse ch = ChrW(11) Then
                        If sb.Length > 0 Then run.Append(New W.Text(sb.ToString()) With {.Space = SpaceProcessingModeValues.Preserve}) : sb.Clear()
                        run.Append(If(ch = vbTab, DirectCast(New W.TabChar(), OpenXmlElement), New W.Break()))
                    ElseIf ch >= " "c Then
                        sb.Append(ch)
                    End If
                    j += 1
                End While
                If sb.Length > 0 Then run.Append(New W.Text(sb.ToString()) With {.Space = SpaceProcessingModeValues.Preserve})
                wp.Append(run)
                i = j
            End While
            Return wp
        End Function

        Private Function BorderElement(Of T As W.BorderType)(b As WBorder) As T
            Dim e As T = Activator.CreateInstance(Of T)()
            Select Case b.Style
                Case WdLineStyle.wdLineStyleSingle : e.Val = W.BorderValues.Single
                Case WdLineStyle.wdLineStyleDot : e.Val = W.BorderValues.Dotted
                Case WdLineStyle.wdLineStyleDouble : e.Val = W.BorderValues.Double
                Case Else : e.Val = W.BorderValues.Nil
            End Select
            e.Size = CUInt(System.Math.Max(2, CInt(b.Width)))
            e.Space = 0UI
            e.Color = ColorHex(b.Color)
            Return e
        End Function

        Private Function WriteTable(t As WTable, counters As Dictionary(Of ListTemplate, Integer)) As W.Table
            ' The grid's columns lie between every cell edge of every row.
            Dim edges As New SortedSet(Of Integer)
            For Each r As WRow In t.Rows
                Dim x As Integer = 0
                For Each c As WCell In r.Cells
                    x += Twips(c.Width)
                    edges.Add(x)
                Next
            Next
            Dim grid As New List(Of Integer)(edges)

            Dim wt As New W.Table()
            Dim tpr As New W.TableProperties()
            tpr.Append(New W.TableWidth() With {.Width = grid.Last().ToString(), .Type = W.TableWidthUnitValues.Dxa})
            Dim tb As New W.TableBorders()
            Dim get1 = Function(k As WdBorderType) If(t.Borders.ContainsKey(k), t.Borders(k), New WBorder() With {.Style = WdLineStyle.wdLineStyleNone})
            tb.Append(BorderElement(Of W.TopBorder)(get1(WdBorderType.wdBorderTop)))
            tb.Append(BorderElement(Of W.LeftBorder)(get1(WdBorderType.wdBorderLeft)))
            tb.Append(BorderElement(Of W.BottomBorder)(get1(WdBorderType.wdBorderBottom)))
            tb.Append(BorderElement(Of W.RightBorder)(get1(WdBorderType.wdBorderRight)))
            tb.Append(BorderElement(Of W.InsideHorizontalBorder)(get1(WdBorderType.wdBorderHorizontal)))
            tb.Append(BorderElement(Of W.InsideVerticalBorder)(get1(WdBorderType.wdBorderVertical)))
            tpr.Append(tb)
            tpr.Append(New W.TableLayout() With {.Type = W.TableLayoutValues.Fixed})
            wt.Append(tpr)
            Dim tg As New W.TableGrid()
            Dim prev As Integer = 0
            For Each g As Integer In grid
                tg.Append(New W.GridColumn() With {.Width = (g - prev).ToString()})
                prev = g
            Next
            wt.Append(tg)

            For Each r As WRow In t.Rows
                Dim tr As New W.TableRow()
                If r.Height > 0 Then
                    tr.Append(New W.TableRowProperties(New W.TableRowHeight() With {.Val = CUInt(Twips(r.Height)), .HeightType = W.HeightRuleValues.AtLeast}))
                End If
                Dim x As Integer = 0
                For Each c As WCell In r.Cells
                    Dim x2 As Integer = x + Twips(c.Width)
                    Dim span As Integer = grid.Where(Function(g) g > x AndAlso g <= x2).Count()
                    x = x2
                    Dim tc As New W.TableCell()
                    Dim tcp As New W.TableCellProperties(New W.TableCellWidth() With {.Width = Twips(c.Width).ToString(), .Type = W.TableWidthUnitValues.Dxa})
                    If span > 1 Then tcp.Append(New W.GridSpan() With {.Val = span})
                    If c.Borders.Count > 0 Then
                        Dim cb As New W.TableCellBorders()
                        If c.Borders.ContainsKey(WdBorderType.wdBorderTop) Then cb.Append(BorderElement(Of W.TopBorder)(c.Borders(WdBorderType.wdBorderTop)))
                        If c.Borders.ContainsKey(WdBorderType.wdBorderLeft) Then cb.Append(BorderElement(Of W.LeftBorder)(c.Borders(WdBorderType.wdBorderLeft)))
                        If c.Borders.ContainsKey(WdBorderType.wdBorderBottom) Then cb.Append(BorderElement(Of W.BottomBorder)(c.Borders(WdBorderType.wdBorderBottom)))
                        If c.Borders.ContainsKey(WdBorderType.wdBorderRight) Then cb.Append(BorderElement(Of W.RightBorder)(c.Borders(WdBorderType.wdBorderRight)))
                        tcp.Append(cb)
                    End If
                    If CInt(c.Shading) <> -16777216 Then
                        tcp.Append(New W.Shading() With {.Val = W.ShadingPatternValues.Clear, .Color = "auto", .Fill = ColorHex(c.Shading)})
                    End If
                    If c.VAlign = WdCellVerticalAlignment.wdCellAlignVerticalCenter Then
                        tcp.Append(New W.TableCellVerticalAlignment() With {.Val = W.TableVerticalAlignmentValues.Center})
                    End If
                    tc.Append(tcp)
                    WriteBlocks(c, tc, counters)
                    tr.Append(tc)
                Next
                wt.Append(tr)
            Next
            Return wt
        End Function
    End Module
End Namespace
