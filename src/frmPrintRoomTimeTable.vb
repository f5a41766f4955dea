''' <summary>
''' Lets the user tick rooms in a tree and prints each ticked room's weekly timetable, two rooms per
''' page. On load the tree gets one root node plus a child for each distinct room in the TimeTable
''' table, and ticking nodes updates a count. The print button hands the ticked leaf rooms to a
''' PrintDocument whose PrintPage handler draws, for each room, a header, a five-day grid of up to
''' eight periods and a print-date footer. The LastRec0 field carries the next room's index across
''' PrintPage calls. It is reset before the dialog and at BeginPrint, so every print or preview pass
''' starts from the first room.
''' </summary>
Public Class frmPrintRoomTimeTable
    ''' <summary>
    ''' Zero-based index into the ticked room list of the next room to draw; PrintPage advances it
    ''' once per drawn room and resumes from it on the following page.
    ''' </summary>
    Dim LastRec0 As Integer = 0

    Private Sub frmPrintRoomTimeTable_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadRooms()
    End Sub

    Private Sub LoadRooms()
        Dim dt As DataTable
        Dim strSQL As String
        Dim NodCnt As Integer = 0

        Me.Cursor = Cursors.WaitCursor

        ' Empty room values are left out, and DISTINCT with ORDER BY gives one child node per
        ' room, in sorted order.
        strSQL = "SELECT DISTINCT [Room] FROM [TimeTable] WHERE Room<>'' ORDER BY Room"

        ' Redrawing is suspended while the tree is rebuilt; the single root added first is the
        ' parent that ticks or unticks every room at once.
        Me.tvRooms.BeginUpdate()
        Me.tvRooms.Nodes.Clear()
        Me.tvRooms.Nodes.Add("Όλες οι Αίθουσες")

        dt = RunSqlAccessR(strSQL, -10, 0)
        For Each dr As DataRow In dt.Rows
            Dim strRoom As String = dr.Item("Room")
            Me.tvRooms.Nodes(0).Nodes.Add(strRoom)
        Next

        Me.tvRooms.EndUpdate()
        ' The rebuilt tree has nothing ticked, so the count starts at zero.
        lblNumberOfSelectedRooms.Text = 0

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        Me.Cursor = Cursors.WaitCursor

        ' Only ticked leaf nodes below the root count, so if there are no room nodes to tick, the
        ' list is empty and the message below is shown.
        Dim SearchNodes() As TreeNode = GetCheckedChildNodes(tvRooms.Nodes)
        Dim chckSearchNode() As String = GetCheckedChildNodesRooms(SearchNodes)

        If chckSearchNode.Length > 0 Then
            PrintTimeTable()
        Else
            MsgBox("Δεν υπάρχει επιλεγμένη Αίθουσα. Παρακαλώ επιλέξτε Αίθουσα/ες " & _
                   "και δοκιμάστε ξανά.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Αδυναμία Εκτύπωσης")
        End If

        Me.Cursor = Cursors.Default
    End Sub

    Public Sub PrintTimeTable()
        LastRec0 = 0

        Dim PrintDocument2 As New System.Drawing.Printing.PrintDocument
        AddHandler PrintDocument2.PrintPage, AddressOf PrintDocument2_PrintPage
        AddHandler PrintDocument2.BeginPrint, AddressOf PrintDocument2_BeginPrint

        Dim printDlg As New PrintDialog()
        Dim Result As DialogResult
        ' A4 is chosen only if the default printer lists it; otherwise the printer's default paper
        ' size stays.
        For paperSizeIndex As Integer = 0 To PrintDocument2.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If PrintDocument2.DefaultPageSettings.PrinterSettings.PaperSizes(paperSizeIndex).Kind = Drawing.Printing.PaperKind.A4 Then
                PrintDocument2.DefaultPageSettings.PaperSize = PrintDocument2.DefaultPageSettings.PrinterSettings.PaperSizes(paperSizeIndex)
                Exit For
            End If
        Next

        ' Margins are in hundredths of an inch, so each side is half an inch, and these values set
        ' the MarginBounds that PrintPage lays out against.
        PrintDocument2.DefaultPageSettings.Margins.Left = 50
        PrintDocument2.DefaultPageSettings.Margins.Right = 50
        PrintDocument2.DefaultPageSettings.Margins.Top = 50
        PrintDocument2.DefaultPageSettings.Margins.Bottom = 50

        printDlg.Document = PrintDocument2
        Result = printDlg.ShowDialog()

        If (Result = Windows.Forms.DialogResult.OK) Then
            ' Picking another printer in the dialog can change PrinterSettings, so A4 is looked up
            ' again among that printer's sizes before printing.
            For paperSizeIndex As Integer = 0 To PrintDocument2.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
                If PrintDocument2.DefaultPageSettings.PrinterSettings.PaperSizes(paperSizeIndex).Kind = Drawing.Printing.PaperKind.A4 Then
                    PrintDocument2.DefaultPageSettings.PaperSize = PrintDocument2.DefaultPageSettings.PrinterSettings.PaperSizes(paperSizeIndex)
                    Exit For
                End If
            Next
            PrintDocument2.Print()
        Else
            ' Any result other than OK, including Cancel, opens a preview of the same document
            ' instead of printing.
            Dim preview As New PrintPreviewDialog()
            preview.Document = PrintDocument2
            preview.ShowDialog()
            preview.Dispose()
        End If

    End Sub

    Private Sub PrintDocument2_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        ' A preview renders the pages once and printing from the preview renders them again, so
        ' each pass must start back at the first room.
        LastRec0 = 0
    End Sub

    Public Sub PrintDocument2_PrintPage( _
        ByVal sender As Object, ByVal e As _
        System.Drawing.Printing.PrintPageEventArgs)
        Dim strSQL As String
        Dim dtFiltered As DataTable
        Dim dtGetData As DataTable
        ' The ticked rooms are read from the tree again on every page, in the same tree order that
        ' LastRec0 counts through.
        Dim SearchNodes() As TreeNode = GetCheckedChildNodes(tvRooms.Nodes)
        Dim chckSearchNode() As String = GetCheckedChildNodesRooms(SearchNodes)

        Dim ColWidth As Single
        Dim CarWidth As Single
        Dim FontName As String
        Dim StyleRe As System.Drawing.FontStyle
        Dim StyleBo As System.Drawing.FontStyle
        Dim StyleUl As System.Drawing.FontStyle
        Dim YPos As Single
        Dim TempYpos As Single
        Dim TextBounds As RectangleF
        Dim NextBounds As RectangleF
        Dim Font8Re As Font
        Dim Font10Re As Font
        Dim Font10Bo As Font
        Dim Font12Bold As Font
        Dim Brush As Brush = Brushes.Black

        ' LineLimit shows only whole lines that fit a box, and EllipsisWord ends cut-off text at a
        ' word with an ellipsis, so long text stays inside its cell.
        Dim Format As New System.Drawing.StringFormat(Drawing.StringFormatFlags.LineLimit)
        Format.Trimming = StringTrimming.EllipsisWord

        ColWidth = e.MarginBounds.Left

        FontName = "Arial"
        StyleRe = FontStyle.Regular
        StyleBo = FontStyle.Bold
        StyleUl = FontStyle.Underline Or FontStyle.Bold
        YPos = e.MarginBounds.Top
        TempYpos = e.MarginBounds.Top

        Font8Re = New Font(FontName, 10, StyleRe)
        Font10Re = New Font(FontName, 12, StyleRe)
        Font10Bo = New Font(FontName, 12, StyleBo)
        Font12Bold = New Font(FontName, 14, StyleBo Or StyleUl)
        ' Everything after font creation runs inside this Try, so the Finally passes the fonts to
        ' DisposeAll on every exit, including the page-break Return and the Exit Sub for missing
        ' settings.
        Try

        Dim z As Integer = 0
        ' Each page walks the whole list again, with z as Row's position; rooms before LastRec0
        ' are passed over. With five ticked rooms, page one draws rooms 0 and 1, page two skips 0
        ' and 1 and draws 2 and 3, and page three draws room 4.
        For Each Row As String In chckSearchNode
            ' The query fetches the room at LastRec0, not Row. The check below draws only when Row
            ' has rows in that result, which happens once z reaches LastRec0. Single quotes are
            ' doubled so the name fits inside the SQL literal.
            strSQL = "SELECT [TimeTableID],[TeacherName],[Day],[Period],[Subject],[Room],[TmSynd] FROM [TimeTable] WHERE Room='" & chckSearchNode(LastRec0).Replace("'", "''") & "' ORDER BY Day, Period"
            dtGetData = RunSqlAccessR(strSQL, -10, 0)

            If z >= LastRec0 And dtGetData.Select("Room='" & Row.Replace("'", "''") & "'").Length > 0 Then


                ' School name and year come from Settings_, and only the first resulting row is
                ' printed.
                Dim query = From Settings In Settings_ Select SchoolName = Settings.Item("SchoolName"), SchoolYear = Settings.Item("SchoolYear")

                dtFiltered = New DataTable
                dtFiltered.Columns.Add("SchoolName", Type.GetType("System.String"))
                dtFiltered.Columns.Add("SchoolYear", Type.GetType("System.String"))
                Dim CurRow As DataRow
                For Each SettingRow In query
                    CurRow = dtFiltered.NewRow
                    CurRow("SchoolName") = SettingRow.SchoolName
                    CurRow("SchoolYear") = SettingRow.SchoolYear
                    dtFiltered.Rows.Add(CurRow)
                Next

                ' Without settings the page ends here with HasMorePages left False, so nothing
                ' more prints.
                If dtFiltered.Rows.Count = 0 Then
                    MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbNewLine & _
                           "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
                    Exit Sub
                End If

                'SchoolName
                ColWidth = e.MarginBounds.Left
                Format.Alignment = StringAlignment.Near
                ' The top line splits the margin width in half: school name on the left, school
                ' year right-aligned in the other half, each 22 high.
                TextBounds = New RectangleF(ColWidth, YPos, e.MarginBounds.Width / 2, 22)
                e.Graphics.DrawString(dtFiltered.Rows(0).Item("SchoolName"), Font8Re, Brush, _
                   TextBounds, Format)
                ColWidth += TextBounds.Width

                'SchoolYear
                Format.Alignment = StringAlignment.Far
                TextBounds = New RectangleF(ColWidth, YPos, e.MarginBounds.Width / 2, 22)
                e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & dtFiltered.Rows(0).Item("SchoolYear"), Font8Re, Brush, _
                   TextBounds, Format)
                ColWidth += TextBounds.Width

                YPos += TextBounds.Height

                ColWidth = e.MarginBounds.Left
                Format.Alignment = StringAlignment.Center
                TextBounds = New RectangleF(ColWidth, YPos, e.MarginBounds.Width, 22)
                e.Graphics.DrawString("ΠΡΟΓΡΑΜΜΑ ΑΙΘΟΥΣΑΣ", Font12Bold, Brush, _
                   TextBounds, Format)
                ColWidth += TextBounds.Width

                YPos += TextBounds.Height

                YPos += 10

                ColWidth = e.MarginBounds.Left
                Format.Alignment = StringAlignment.Near
                ' A 180-wide label comes first, then the room name fills the rest of the line;
                ' Width - ColWidth + Left is the distance from ColWidth to the right margin.
                TextBounds = New RectangleF(ColWidth, YPos, 180, 22)
                e.Graphics.DrawString("ΑΙΘΟΥΣΑ:", Font10Re, Brush, _
                   TextBounds, Format)
                ColWidth += TextBounds.Width

                Dim DRSyn() As DataRow = dtGetData.Select("Room='" & Row.Replace("'", "''") & "'")
                Format.Alignment = StringAlignment.Near
                TextBounds = New RectangleF(ColWidth, YPos, e.MarginBounds.Width - ColWidth + e.MarginBounds.Left, 22)
                e.Graphics.DrawString(DRSyn(0).Item("Room"), Font10Bo, Brush, _
                    TextBounds, Format)
                ColWidth += TextBounds.Width

                YPos += TextBounds.Height

                YPos += 10
                ColWidth = e.MarginBounds.Left
                Format.Alignment = StringAlignment.Near
                ' An empty 20-wide corner cell sits above the period-number column.
                TextBounds = New RectangleF(ColWidth, YPos, 20, 22)
                e.Graphics.DrawRectangle(Pens.Black, ColWidth, _
                   YPos, TextBounds.Width, TextBounds.Height)

                ColWidth += TextBounds.Width
                ' The remaining width is split into five day columns and rounded to a whole
                ' number. Example: with Left 50 and Width 727, ColWidth is 70 here, and (727 - 70
                ' + 50) / 5 = 141.4 gives 141.
                CarWidth = CInt((e.MarginBounds.Width - ColWidth + e.MarginBounds.Left) / 5)

                Dim DayList() As String = {"Δευτέρα", "Τρίτη", "Τετάρτη", "Πέμπτη", "Παρασκευή"}
                For c As Integer = 0 To 4
                    Format.Alignment = StringAlignment.Center
                    TextBounds = New RectangleF(ColWidth, YPos, CarWidth, 22)
                    e.Graphics.DrawRectangle(Pens.Black, ColWidth, _
                       YPos, TextBounds.Width, TextBounds.Height)

                    e.Graphics.DrawString(DayList(c), Font10Re, Brush, _
                        TextBounds, Format)
                    ColWidth += TextBounds.Width
                Next
                YPos += TextBounds.Height

                ' Periods 1 to 7 are always drawn. Period 8 gets a row only if this room has some
                ' period-8 entry; otherwise Allowed becomes False and that row is left out.
                Dim Allowed As Boolean = True
                ' The vertical centring set here stays on Format for every grid cell and for the
                ' footer, since nothing resets it.
                Format.LineAlignment = StringAlignment.Center
                For i As Integer = 1 To 8
                    Dim drPer() As DataRow

                    If i = 8 Then
                        drPer = dtGetData.Select("Period = " & i & " AND Room='" & Row.Replace("'", "''") & "'")
                        If drPer.Length = 0 Then
                            Allowed = False
                        End If
                    End If

                    If Allowed Then

                        ' Each period row is 48 high, split below into three 16-high bands for
                        ' TmSynd, Subject and TeacherName.
                        Dim RHeight As Integer = 48

                        ColWidth = e.MarginBounds.Left
                        Format.Alignment = StringAlignment.Near
                        TextBounds = New RectangleF(ColWidth, YPos, 20, RHeight)
                        e.Graphics.DrawRectangle(Pens.Black, ColWidth, _
                           YPos, TextBounds.Width, TextBounds.Height)

                        e.Graphics.DrawString(i, Font8Re, Brush, _
                           TextBounds, Format)
                        ColWidth += TextBounds.Width

                        ' The outer check guarantees at least one row for this room, which
                        ' CopyToDataTable needs because it throws on an empty set.
                        Dim tmpDt As DataTable = dtGetData.Select("Room='" & Row.Replace("'", "''") & "'").CopyToDataTable

                        For c As Integer = 0 To 4
                            Format.Alignment = StringAlignment.Center
                            TextBounds = New RectangleF(ColWidth, YPos, CarWidth, RHeight)
                            ' Day is matched against the Greek weekday names in DayList, so the stored
                            ' text must be exactly the same.
                            drPer = tmpDt.Select("Day='" & DayList(c) & "' AND Period = " & i & " AND Room='" & Row.Replace("'", "''") & "'")
                            e.Graphics.DrawRectangle(Pens.Black, ColWidth, _
                                YPos, TextBounds.Width, TextBounds.Height)
                            NextBounds = New RectangleF(ColWidth, YPos, CarWidth, RHeight / 3)
                            TempYpos = YPos
                            ' Only the first matching entry is shown; a cell with no entry keeps
                            ' just its border.
                            If drPer.Length > 0 Then
                                e.Graphics.DrawString(drPer(0).Item("TmSynd"), Font8Re, Brush, _
                                    NextBounds, Format)
                            End If

                            TempYpos += NextBounds.Height
                            NextBounds = New RectangleF(ColWidth, TempYpos, CarWidth, RHeight / 3)
                            If drPer.Length > 0 Then
                                e.Graphics.DrawString(drPer(0).Item("Subject"), Font8Re, Brush, _
                                    NextBounds, Format)
                            End If

                            TempYpos += NextBounds.Height
                            NextBounds = New RectangleF(ColWidth, TempYpos, CarWidth, RHeight / 3)
                            If drPer.Length > 0 Then
                                e.Graphics.DrawString(drPer(0).Item("TeacherName"), Font8Re, Brush, _
                                    NextBounds, Format)
                            End If

                            ColWidth += TextBounds.Width
                        Next
                        YPos += TextBounds.Height
                    End If
                Next

                ColWidth = e.MarginBounds.Left
                Format.Alignment = StringAlignment.Near
                TextBounds = New RectangleF(ColWidth, YPos, e.MarginBounds.Width, 20)
                ' The dddd and MMMM patterns write the day and month names of the current culture.
                e.Graphics.DrawString("Ημερομηνία Εκτύπωσης: " & GetDateTimeFromSQLServer().ToString("dddd, dd MMMM yyyy"), Font8Re, Brush, _
                    TextBounds, Format)
                ColWidth += TextBounds.Width

                ' Leaves a 50-unit gap before the second room on the same page.
                YPos += 50

                ' After each room, if an even number of rooms has been drawn and rooms remain, the
                ' page ends and PrintPage is called again. Example: with 3 rooms, LastRec0 is 2
                ' after the second room, so page two starts; after the third room the loop ends
                ' and HasMorePages stays False.
                LastRec0 += 1
                If LastRec0 Mod 2 = 0 And Not chckSearchNode.Length = LastRec0 Then
                    e.HasMorePages = True
                    Return
                End If
            End If
            z += 1
        Next
        Finally
            DisposeAll(Font8Re, Font10Re, Font10Bo, Font12Bold, Format)
        End Try
    End Sub

    Private Sub tvRooms_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvRooms.AfterCheck
        Me.Cursor = Cursors.WaitCursor

        ' Ticking the root copies its state to every room. Each child change raises AfterCheck
        ' again, which finds no children there and only recounts.
        If e.Node.Nodes.Count > 0 Then
            For Each n As TreeNode In e.Node.Nodes
                n.Checked = e.Node.Checked
            Next
        End If

        Dim SearchNodes() As TreeNode = GetCheckedChildNodes(tvRooms.Nodes)
        Dim chckSearchNode() As String = GetCheckedChildNodesRooms(SearchNodes)
        ' Shows the number of ticked rooms, not counting the root.
        lblNumberOfSelectedRooms.Text = chckSearchNode.Length

        Me.Cursor = Cursors.Default
    End Sub

    Private Function GetCheckedChildNodes(ByVal nodes As TreeNodeCollection) As TreeNode()
        Dim treeNodes As New List(Of TreeNode)
        For Each Node As TreeNode In nodes
            ' Level > 0 excludes the root and Nodes.Count = 0 keeps only leaves; each node's
            ' descendants are added right after it, which gives tree order.
            If Node.Checked AndAlso Node.Level > 0 AndAlso Node.Nodes.Count = 0 Then
                treeNodes.Add(Node)
            End If

            treeNodes.AddRange(GetCheckedChildNodes(Node.Nodes))
        Next
        Return treeNodes.ToArray
    End Function

    ''' <summary>
    ''' Returns the nodes' display texts in the same order; these texts are the room values used in
    ''' the SQL and the row filters.
    ''' </summary>
    Private Function GetCheckedChildNodesRooms(ByVal nodes() As TreeNode) As String()
        Dim treeNodesText As New List(Of String)
        For Each Child As TreeNode In nodes
            Dim TextR As String = Child.Text

            treeNodesText.Add(TextR)
        Next
        Return treeNodesText.ToArray
    End Function
End Class
