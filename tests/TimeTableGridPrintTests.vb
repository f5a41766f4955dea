Imports Xunit
Imports Melvirel.Tests.SubstitutesFixture

''' <summary>
''' The grid prints of Search > Room (and, from TimeTableTests, Search > Student) through
''' MyPrintModule.dgvPrint. Mono's printing (libgdiplus) draws none of their text, so each PDF is
''' known by what survives: its pages and the cell boxes drawn on them, the column headers on each
''' page and one box per visible cell of each row.
''' </summary>
Public Class TimeTableGridPrintTests
    ''' <summary>The number of stroked rectangles (the cell boxes) in the content streams of a PDF.</summary>
    Public Shared Function CellBoxes(pdf As String) As Integer
        Dim data = IO.File.ReadAllBytes(pdf)
        Dim raw = System.Text.Encoding.GetEncoding(28591).GetString(data)
        Dim count = 0
        Dim at = 0
        Do
            Dim start = raw.IndexOf("stream", at, StringComparison.Ordinal)
            If start < 0 Then Exit Do
            If start >= 3 AndAlso raw.Substring(start - 3, 3) = "end" Then
                at = start + 6
                Continue Do
            End If
            Dim body = start + 6
            If raw(body) = vbCr Then body += 1
            If raw(body) = vbLf Then body += 1
            Dim finish = raw.IndexOf("endstream", body, StringComparison.Ordinal)
            If finish < 0 Then Exit Do
            Dim content As String
            Try
                ' FlateDecode: a two-byte zlib header, then deflate.
                Using input As New IO.MemoryStream(data, body + 2, finish - body - 2), inflate As New IO.Compression.DeflateStream(input, IO.Compression.CompressionMode.Decompress), output As New IO.MemoryStream
                    inflate.CopyTo(output)
                    content = System.Text.Encoding.GetEncoding(28591).GetString(output.ToArray())
                End Using
            Catch ex As Exception
                content = raw.Substring(body, finish - body)
            End Try
            count += System.Text.RegularExpressions.Regex.Matches(content, "re\s+S\b").Count
            at = finish + 9
        Loop
        Return count
    End Function

    Friend Shared Function VisibleColumns(grid As DataGridView) As Integer
        Return grid.Columns.Cast(Of DataGridViewColumn).Count(Function(c) c.Visible)
    End Function

    ''' <summary>
    ''' Prints with the dialog's OK and waits for the PDF of pages pages that holds a box for the
    ''' headers of each page and for each cell of the rows.
    ''' </summary>
    Friend Shared Function PrintedGrid(since As DateTime, pages As Integer, rows As Integer, columns As Integer) As String
        Return RegistrationHost.WaitForPdf(since, Function(pdf) RegistrationHost.PdfPages(pdf) = pages AndAlso CellBoxes(pdf) = columns * (rows + pages))
    End Function

    ''' <summary>
    ''' Search > Room prints the grid shown: a room's free periods of the week run over two pages,
    ''' the headers repeated on the second, every row printed once; the room's day fits one page.
    ''' With nothing shown there is nothing to print.
    ''' </summary>
    <Fact>
    Public Sub SearchRoom_PrintsTheFreePeriodsOverTwoPages_AndTheDayOnOne()
        LogInAdmin()
        Dim teacher = "Ανδρέου Αντιγόνη"
        AddTeacher(teacher, "Τρίτη", {"ΤΩ1/ΡΩ-ΕΚΤ", "ΤΩ2/ΡΩ-ΕΚΤ", "", "", "", "", ""})
        FillCaches()
        Dim tuesday As New Date(2026, 12, 8)
        InGreek(
            Sub()
                Assert.True(OpenFromMain(Of Global.Melvirel.frmTTRooms)(Sub(m) m.msMainMenu_Search_Room.PerformClick(),
                    Sub(f)
                        Messages.Clear()
                        f.cmdPrint.PerformClick()
                        Assert.Contains(Messages, Function(m) m = "Προειδοποίηση: Δεν υπάρχουν δεδομένα για εκτύπωση")

                        f.DateTimePicker1.Value = tuesday
                        f.rbFreePeriod.Checked = True
                        f.cmbRoom.SelectedIndex = f.cmbRoom.FindStringExact("ΡΩ-ΕΚΤ")
                        Application.DoEvents()
                        Dim rows = f.dgvFreePeriod.Rows.Count
                        Assert.True(rows > 30)
                        Dim since = DateTime.Now
                        OkThePrintDialog()
                        f.cmdPrint.PerformClick()
                        Assert.NotNull(PrintedGrid(since, 2, rows, VisibleColumns(f.dgvFreePeriod)))

                        f.rbRoomProgram.Checked = True
                        Application.DoEvents()
                        Assert.Equal(2, f.dgvFreePeriod.Rows.Count)
                        since = DateTime.Now
                        OkThePrintDialog()
                        f.cmdPrint.PerformClick()
                        Assert.NotNull(PrintedGrid(since, 1, 2, VisibleColumns(f.dgvFreePeriod)))
                    End Sub))
            End Sub)
    End Sub
End Class
