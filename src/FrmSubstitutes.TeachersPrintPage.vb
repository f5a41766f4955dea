' Draws one printed page of the daily sheet of teacher substitutions and changes, and is meant to
' be called once per page by a PrintDocument. Each call draws a header from the settings and the
' chosen date, a table head, and then rows of dgvAbscent in groups of three until the next group
' would not fit. Progress between calls is kept in the form's CurrRecord, CurrPage and NextPage.
' When a page is full it sets HasMorePages and returns, so the next call resumes at the row it
' stopped on. The fonts and StringFormat built here are disposed in the Finally block whichever
' way the method exits.
Imports System.Data.SqlTypes
Imports System.Linq
Imports System.Data
Imports System.Data.DataTableExtensions
Imports System.Windows.Forms.ListView
Imports System.Data.OleDb
Imports System.Data.SqlClient
Partial Public Class FrmSubstitutes
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the page numbered CurrPage, starting at row CurrRecord; the list of affected teachers
    ''' appears only when CurrPage is 1.
    ''' </summary>
    Public Sub PrintDocument2_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim CurrRowHei As Integer
        Dim GroupX As Integer
        Dim GroupY As Integer
        Dim CellWidth As Integer
        Dim XPosition As Single = e.MarginBounds.Left
        Dim YPosition As Single = e.MarginBounds.Top
        Dim Rect As RectangleF
        Dim FontSize As Integer = 12
        Dim FontFamil = "Arial" 'πχ Times New Roman
        Dim FontStyle1 As FontStyle = FontStyle.Bold
        Dim FontStyle2 As FontStyle = FontStyle.Regular
        Dim FontStyle3 As FontStyle = FontStyle.Bold Or FontStyle.Underline
        ' One StringFormat is shared by every DrawString below, so its Alignment is set again
        ' before each block that needs a different one.
        Dim Sf As New StringFormat(StringFormatFlags.LineLimit)
        Dim dtSchool As New DataTable
        Dim PrintFont As Font = New Font(FontFamil, FontSize, FontStyle2)
        Dim PrintFont10 As Font = New Font(FontFamil, 10, FontStyle2)
        Dim PrintFontB As Font = New Font(FontFamil, FontSize, FontStyle1)
        Dim PrintFontBU As Font = New Font(FontFamil, FontSize, FontStyle1)
        Dim PrintFontBIG As Font = New Font(FontFamil, 14, FontStyle1)
        Try
        Dim PrintColor As Brush = Brushes.Black
        Dim CurrCell As Integer
        Dim i As Integer = 1
        Dim LastBold As Boolean
        Sf.LineAlignment = StringAlignment.Center
        Sf.Trimming = StringTrimming.EllipsisCharacter

        ' Copies SchoolName and SchoolYear from each Settings_ entry into dtSchool; only row 0 is
        ' used afterwards.
        Dim query = (From Settings In Settings_).Select(Function(Settings) New With {
                .SchoolName = Settings("SchoolName"),
                .SchoolYear = Settings("SchoolYear")
        })

        dtSchool = New DataTable
        dtSchool.Columns.Add("SchoolName", Type.GetType("System.String"))
        dtSchool.Columns.Add("SchoolYear", Type.GetType("System.String"))

        For Each schoolInfo In query
            Dim dr As DataRow = dtSchool.NewRow()
            dr("SchoolName") = schoolInfo.SchoolName
            dr("SchoolYear") = schoolInfo.SchoolYear
            dtSchool.Rows.Add(dr)
        Next

        ' A missing school name stops the whole page at this message, so nothing but a blank page
        ' is printed.
        If IsDBNull(dtSchool.Rows.Item(0).Item("SchoolName")) Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf &
                 "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
        Else
            Sf.Alignment = StringAlignment.Near
            ' The school line sits halfway between the page edge and the top margin: with a top
            ' margin of 100 the box starts at y 50 and is 30 high.
            Rect = New RectangleF(XPosition, YPosition - (YPosition / 2), e.MarginBounds.Width / 2, 30)
            e.Graphics.DrawString(dtSchool.Rows.Item(0).Item("SchoolName"), PrintFont10, PrintColor, Rect, Sf)
            XPosition += Rect.Width
            Sf.Alignment = StringAlignment.Far
            Rect = New RectangleF(XPosition, YPosition - (YPosition / 2), e.MarginBounds.Right - XPosition, 30)
            e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & dtSchool.Rows.Item(0).Item("SchoolYear"), PrintFont10, PrintColor, Rect, Sf)
            XPosition += Rect.Width

            ' With a top margin of 100 this gives 100 + 30 - 50 = 80, the bottom of the header
            ' box, which Math.Max then raises back to 100 so the title never starts above the
            ' margin.
            YPosition += Rect.Height - (YPosition / 2)
            YPosition = Math.Max(YPosition, e.MarginBounds.Top)
            XPosition = e.MarginBounds.Left
            Sf.Alignment = StringAlignment.Center
            Rect = New RectangleF(XPosition, YPosition, e.MarginBounds.Width, 30)
            e.Graphics.DrawString("ΔΕΛΤΙΟ ΑΝΑΠΛΗΡΩΣΕΩΝ / ΑΛΛΑΓΩΝ ΚΑΘΗΓΗΤΩΝ", PrintFontBIG, PrintColor, Rect, Sf)
            XPosition += Rect.Width
            YPosition += Rect.Height

            XPosition = e.MarginBounds.Left
            Sf.Alignment = StringAlignment.Near
            Rect = New RectangleF(XPosition, YPosition, 200, 40)
            GetDayNameByDate(DateTimePicker1.Value)

            e.Graphics.DrawString("ΗΜΕΡΑ: " & GetDayNameByDate(DateTimePicker1.Value), PrintFontB, PrintColor, Rect, Sf)
            XPosition += Rect.Width
            ' The newest LastSaved is not selected explicitly; TOP(1) takes whatever row the query
            ' returns first for that date.
            Dim SqlCommand As String = "SELECT TOP(1) LastSaved FROM Substitutes WHERE dte='" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "'"
            Dim dt As DataTable = RunSqlAccessR(SqlCommand, -10, 0)
            Dim LastSaved As String = ""
            ' LastSaved stays empty when there is no row or the value is null, and the date line
            ' is then printed without the last-change note.
            If dt.Rows.Count > 0 Then
                If Not IsDBNull(dt.Rows(0).Item("LastSaved")) Then
                    LastSaved = CType(dt.Rows(0).Item("LastSaved"), Date).ToString("H:mm")
                    LastSaved = CType(dt.Rows(0).Item("LastSaved"), Date).ToString("dd/MM/yy H:mm")
                End If
            End If
            Sf.Alignment = StringAlignment.Far
            Rect = New RectangleF(XPosition, YPosition, e.MarginBounds.Right - XPosition, 40)
            GetDayNameByDate(DateTimePicker1.Value)
            If LastSaved = "" Then
                e.Graphics.DrawString("ΗΜΕΡΟΜΗΝΙΑ: " & DateTimePicker1.Value.ToString("dd/MM/yyyy"), PrintFontB, PrintColor, Rect, Sf)
            Else
                e.Graphics.DrawString("ΗΜΕΡΟΜΗΝΙΑ: " & DateTimePicker1.Value.ToString("dd/MM/yyyy") & " (Τελευταία Αλλαγή: " & LastSaved & ")", PrintFontB, PrintColor, Rect, Sf)
            End If
            XPosition += Rect.Width
            YPosition += Rect.Height

            'Σε πρώτη σελίδα εμφανίζονται οι illness
            If CurrPage = 1 Then
                'εύρεση και εμφάνιση καθηγητών που αντικαθιστά ο Sub_Exo
                SqlCommand = "SELECT FullName FROM Substitutes WHERE dte='" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "'"
                ' Every name saved for the date except Sub_ExoBD is collected, cut at any
                ' ExtraWords entry and de-duplicated.
                dt = RunSqlAccessR(SqlCommand, -10, 0)
                Dim list As List(Of String) = New List(Of String)
                For Each R As DataRow In dt.Rows
                    If R.Item("FullName") <> Sub_ExoBD Then
                        Dim txtNew As String = R.Item("FullName")
                        For Each l As String In ExtraWords
                            ' A word found at index 0 is ignored; found at index 5, the name keeps
                            ' only its first 5 characters.
                            If txtNew.IndexOf(l) > 0 Then
                                txtNew = txtNew.Remove(txtNew.IndexOf(l))
                            End If
                        Next
                        ' Names that become equal after trimming are listed once, in the order
                        ' they first appear.
                        If Not list.Contains(txtNew) Then list.Add(txtNew)
                    End If
                Next
                Dim str As String = ""
                For Each exo As String In list
                    str &= exo & ", "
                Next
                ' Removing the last two characters drops the trailing ", " of the joined list;
                ' with no names the whole line is skipped.
                If str.Length > 0 Then
                    str = str.Remove(str.Length - 2)
                    XPosition = e.MarginBounds.Left
                    Sf.Alignment = StringAlignment.Near
                    ' The height is measured from the label and the names together at the page width.
                    Rect = New RectangleF(XPosition, YPosition, e.MarginBounds.Width, CSng(Math.Ceiling(e.Graphics.MeasureString("Ονόματα Επηρεαζόμενων Καθηγητών: " & str, PrintFont, e.MarginBounds.Width, Sf).Height)))
                    e.Graphics.DrawString("Ονόματα Επηρεαζόμενων Καθηγητών: " & str, PrintFont, PrintColor, Rect, Sf)
                    YPosition += Rect.Height
                    YPosition += 20
                End If
            End If

            XPosition = e.MarginBounds.Left
            Sf.Alignment = StringAlignment.Near
            Rect = New RectangleF(XPosition, YPosition, 40, 20)
            e.Graphics.DrawString("Α/Α", PrintFont, PrintColor, Rect, Sf)
            XPosition += Rect.Width
            Sf.Alignment = StringAlignment.Near
            Rect = New RectangleF(XPosition, YPosition, 160, 20)
            e.Graphics.DrawString("ΟΝΟΜΑ ΑΠΟΝΤΑ", PrintFont, PrintColor, Rect, Sf)
            XPosition += Rect.Width

            ' The 200 points used by the number and name columns are subtracted first, and the
            ' rest is split evenly between periods.
            CellWidth = CInt(e.MarginBounds.Right - XPosition)
            DecideOrario()
            ' DecideOrario runs before this division, so the width depends on the NoOfPer value
            ' present after that call.
            CellWidth = CInt(CellWidth / NoOfPer)

            Sf.Alignment = StringAlignment.Near
            For i = 1 To NoOfPer
                Rect = New RectangleF(XPosition, YPosition, CellWidth, 20)
                e.Graphics.DrawString(i & "η Περίοδος", PrintFont, PrintColor, Rect, Sf)
                XPosition += Rect.Width
            Next
            YPosition += Rect.Height
            '====================================================================================================
            LastBold = False
            ' Only the row whose index equals CurrRecord is handled, and CurrRecord then moves one
            ' step on, so each call continues from where the previous page stopped.
            For Each row As DataGridViewRow In dgvAbscent.Rows
                If row.Index = CurrRecord Then
                    CurrRecord = row.Index + 1

                    ' Groups of three rows alternate shading: rows 0-2 are plain, rows 3-5 are
                    ' grey, rows 6-8 plain again.
                    If Int(row.Index / 3) Mod 2 = 0 Then LastBold = False Else LastBold = True

                    'Εδώ ελέγχεται αν έχουμε φτάσει 1/2 πριν το κάτω μέρος της σελίδας και  πρέπει να μετακινηθεί στην επόμενη σελίδα
                    If row.Index Mod 3 = 0 Then

                        ' Before a group is drawn, the heights of all three of its rows are
                        ' estimated so that a group is never split across pages.
                        Dim TempMax As Integer = 0
                        For q As Integer = 0 To 2
                            i = 0
                            For Each column As DataGridViewColumn In dgvAbscent.Columns
                                If column.Name <> "Όνομα" And Not IsDBNull(dgvAbscent.Item(column.Index, row.Index + q).Value) Then
                                    CurrCell = e.Graphics.MeasureString(dgvAbscent.Item(column.Index, row.Index + q).Value, PrintFont).Width
                                    ' A cell's line count is its text width over the cell width,
                                    ' rounded, plus one: 130 wide in a 100 wide cell gives 1 + 1 =
                                    ' 2 lines.
                                    i = Math.Max(Math.Round(CurrCell / CellWidth) + 1, i)
                                End If
                            Next
                            TempMax += i
                        Next

                        ' The estimate uses 22 points per line while rows are drawn at 20, which
                        ' leaves some slack before the bottom margin.
                        Dim TempHei As Integer = CType((YPosition + TempMax * 22), Integer)
                        If TempHei > e.MarginBounds.Bottom Then
                            YPosition = e.MarginBounds.Bottom + 10
                            XPosition = e.MarginBounds.Left
                            ' NextPage is true on every page after the first, so only those pages
                            ' also print the note that they continue a previous page.
                            If NextPage Then
                                Sf.Alignment = StringAlignment.Near
                                Rect = New RectangleF(XPosition, YPosition, e.MarginBounds.Width / 2 - 20, 20)
                                e.Graphics.DrawString("...συνέχεια από προηγούμενη σελίδα.", PrintFont, PrintColor, Rect, Sf)
                                XPosition += Rect.Width + 40
                                Sf.Alignment = StringAlignment.Far

                                Rect = New RectangleF(XPosition, YPosition, e.MarginBounds.Width / 2 - 20, 20)
                                e.Graphics.DrawString("Συνέχεια στην επόμενη σελίδα...", PrintFont, PrintColor, Rect, Sf)
                                XPosition = e.MarginBounds.Width / 2 - 20 + e.MarginBounds.Left
                                Sf.Alignment = StringAlignment.Center
                                Rect = New RectangleF(XPosition, YPosition, 40, 20)
                                e.Graphics.DrawString("- " & CurrPage & " -", PrintFont, PrintColor, Rect, Sf)
                            Else
                                ' XPosition is the left margin here, so the box starts 20 past the
                                ' page middle and, at width / 2 - 20, ends on the right margin.
                                XPosition += e.MarginBounds.Width / 2 + 20
                                Sf.Alignment = StringAlignment.Far
                                Rect = New RectangleF(XPosition, YPosition, e.MarginBounds.Width / 2 - 20, 20)
                                e.Graphics.DrawString("Συνέχεια στην επόμενη σελίδα...", PrintFont, PrintColor, Rect, Sf)
                                XPosition = e.MarginBounds.Width / 2 - 20 + e.MarginBounds.Left
                                Sf.Alignment = StringAlignment.Center
                                Rect = New RectangleF(XPosition, YPosition, 40, 20)
                                e.Graphics.DrawString("- " & CurrPage & " -", PrintFont, PrintColor, Rect, Sf)
                            End If

                            ' HasMorePages asks the PrintDocument for another call; CurrRecord was
                            ' already advanced above, so it is moved back one to restart the next
                            ' page at this group's first row.
                            e.HasMorePages = True
                            NextPage = True
                            CurrRecord -= 1
                            CurrPage += 1
                            Exit Sub
                        End If

                    End If

                    ' At the first row of a group the group's top and running height are reset,
                    ' because the number and name cells are drawn only after all three rows.
                    If row.Index Mod 3 = 0 Then
                        CurrRowHei = 0
                        GroupX = e.MarginBounds.Left
                        GroupY = CInt(YPosition)
                    End If
                    ' Starting at 1 guarantees at least one 20 point line even when every cell in
                    ' the row is empty.
                    i = 1
                    For Each column As DataGridViewColumn In dgvAbscent.Columns
                        If column.Name <> "Όνομα" And Not IsDBNull(dgvAbscent.Item(column.Index, row.Index).Value) Then
                            CurrCell = e.Graphics.MeasureString(dgvAbscent.Item(column.Index, row.Index).Value, PrintFont).Width
                            i = Math.Max(Math.Round(CurrCell / CellWidth) + 1, i)
                        End If
                    Next

                    ' Period cells begin 200 points from the left, past the 40 point number column
                    ' and the 160 point name column.
                    XPosition = e.MarginBounds.Left + 200
                    For Each column As DataGridViewColumn In dgvAbscent.Columns
                        ' Empty cells still get a bordered box so the period grid stays aligned;
                        ' filled cells get the same box plus their centred text.
                        If column.Name <> "Όνομα" And IsDBNull(dgvAbscent.Item(column.Index, row.Index).Value) Then
                            Rect = New RectangleF(XPosition, YPosition, CellWidth, 20 * i)
                            If LastBold Then e.Graphics.FillRectangle(Brushes.LightGray, Rect) 'Colors
                            e.Graphics.DrawRectangle(Pens.Black, Rect.X, Rect.Y, Rect.Width, Rect.Height)
                            XPosition += Rect.Width
                        End If
                        If column.Name <> "Όνομα" And Not IsDBNull(dgvAbscent.Item(column.Index, row.Index).Value) Then
                            Sf.Alignment = StringAlignment.Center
                            Rect = New RectangleF(XPosition, YPosition, CellWidth, 20 * i)
                            If LastBold Then e.Graphics.FillRectangle(Brushes.LightGray, Rect) 'Colors
                            e.Graphics.DrawRectangle(Pens.Black, Rect.X, Rect.Y, Rect.Width, Rect.Height)
                            e.Graphics.DrawString(dgvAbscent.Item(column.Index, row.Index).Value, PrintFont, PrintColor, Rect, Sf)
                            XPosition += Rect.Width
                        End If
                    Next
                    ' Every cell in a row has height 20 * i, so the last box drawn gives the row's
                    ' height.
                    YPosition += Rect.Height
                    CurrRowHei += i

                    ' After the third row of a group the shared number and name cells are drawn
                    ' over the full group height, CurrRowHei lines of 20 points.
                    If (row.Index + 1) Mod 3 = 0 Then
                        XPosition = e.MarginBounds.Left
                        Sf.Alignment = StringAlignment.Center
                        Rect = New RectangleF(XPosition, GroupY, 40, CType(CurrRowHei * 20, Integer))
                        If LastBold Then e.Graphics.FillRectangle(Brushes.LightGray, Rect) 'Colors
                        e.Graphics.DrawRectangle(Pens.Black, Rect.X, Rect.Y, Rect.Width, Rect.Height)
                        ' The group number comes from the row index: row 5 gives Int(5 / 3) + 1 =
                        ' 2.
                        e.Graphics.DrawString(Int(row.Index / 3) + 1, PrintFont, PrintColor, Rect, Sf)
                        XPosition += Rect.Width
                        Sf.Alignment = StringAlignment.Near
                        Rect = New RectangleF(XPosition, GroupY, 160, CType(CurrRowHei * 20, Integer))
                        If LastBold Then e.Graphics.FillRectangle(Brushes.LightGray, Rect) 'Colors
                        e.Graphics.DrawRectangle(Pens.Black, Rect.X, Rect.Y, Rect.Width, Rect.Height)
                        ' The name is taken from column 0 of the group's middle row, row.Index -
                        ' 1, the same row the cell is drawn beside.
                        e.Graphics.DrawString(dgvAbscent.Item(0, row.Index - 1).Value, PrintFont, PrintColor, Rect, Sf)
                    End If
                End If
            Next
            ' This point is reached only when every row has been drawn, so HasMorePages keeps its
            ' default and printing stops after this page.
            If NextPage Then
                YPosition = e.MarginBounds.Bottom + 10
                XPosition = e.MarginBounds.Left
                Sf.Alignment = StringAlignment.Near
                Rect = New RectangleF(XPosition, YPosition, e.MarginBounds.Width / 2, 20)
                e.Graphics.DrawString("...συνέχεια από προηγούμενη σελίδα.", PrintFont, PrintColor, Rect, Sf)
                Sf.Alignment = StringAlignment.Far
            End If

            ' The page number box is 40 wide and centred by starting 20 left of the page middle,
            ' just below the bottom margin.
            XPosition = e.MarginBounds.Width / 2 - 20 + e.MarginBounds.Left
            YPosition = e.MarginBounds.Bottom + 10
            Sf.Alignment = StringAlignment.Center
            Rect = New RectangleF(XPosition, YPosition, 40, 20)

            e.Graphics.DrawString("- " & CurrPage & " -", PrintFont, PrintColor, Rect, Sf)
        End If
        Finally
            ' The Finally block also runs after the early Exit Sub at a page break, so fonts and
            ' the StringFormat are released on every call.
            Sf.Dispose()
            PrintFont.Dispose()
            PrintFont10.Dispose()
            PrintFontB.Dispose()
            PrintFontBU.Dispose()
            PrintFontBIG.Dispose()
        End Try
    End Sub

End Class
