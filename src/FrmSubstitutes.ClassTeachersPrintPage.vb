Imports System.Drawing.Printing

Partial Public Class FrmSubstitutes
    Inherits System.Windows.Forms.Form


#Region "Print"



    Sub PrintDocument3_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim xPos As Single = e.MarginBounds.Left
        Dim yPos As Single = e.MarginBounds.Top
        Dim LM As Integer = 1   'Left Margin
        Dim FontSizeBig As Integer = 8
        Dim FontName As String = "Arial"
        Dim FontStyleBold As FontStyle = FontStyle.Bold

        Dim FontStyleNormal As FontStyle = FontStyle.Regular
        Dim FontStyleUnderline As FontStyle = FontStyle.Underline + FontStyle.Bold
        Dim RectSize As SizeF
        Dim rect As RectangleF
        ' LineLimit shows only whole lines in a cell, and EllipsisCharacter marks any text that is
        ' still cut off.
        Dim sf As StringFormat = New StringFormat(StringFormatFlags.LineLimit)


        Dim SettingsData As New DataTable

        Dim rfont_CLS As Font = New Font(FontName, FontSizeBig, FontStyleNormal)
        Dim rfont_head As Font = New Font(FontName, 10, FontStyleNormal)
        Dim rfont_Subhead As Font = New Font(FontName, 10, FontStyleBold)
        Dim rfont_Small As Font = New Font(FontName, FontSizeBig, FontStyleBold)
        Dim rfont_Total As Font = New Font(FontName, FontSizeBig, FontStyleBold)

        Dim rfont_Title As Font = New Font(FontName, 14, FontStyleBold)

        Dim rBrush As Brush = System.Drawing.Brushes.Black
        Try


        'Formatting -----------------------------------------------------------------------
        'Format for strings in shape----------
        sf.LineAlignment = StringAlignment.Center
        sf.Trimming = StringTrimming.EllipsisCharacter
        'Format for strings in shape----------
        'Inserting school infromation -----
        Dim tt = From Settings In Settings_ Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear")

        SettingsData = New DataTable
        SettingsData.Columns.Add("SchoolName", Type.GetType("System.String"))
        SettingsData.Columns.Add("SchoolYear", Type.GetType("System.String"))

        For Each i In tt
            Dim row As DataRow = SettingsData.NewRow
            row("SchoolName") = i.SchoolName
            row("SchoolYear") = i.SchoolYear
            SettingsData.Rows.Add(row)

        Next


        ' The header cannot be drawn without a school name, so the page is left blank.
        ' HasMorePages stays False, so the print job ends here.
        If IsDBNull(SettingsData.Rows(0).Item("SchoolName")) Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf & _
                   "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, _
                   "Όνομα Σχολείου και Σχολική χρονιά")
            Exit Sub

        End If

        sf.Alignment = StringAlignment.Near
        RectSize = e.Graphics.MeasureString(SettingsData.Rows(0).Item("SchoolName"), rfont_head)
        rect = New RectangleF(xPos, yPos - 25, RectSize.Width, RectSize.Height)
        e.Graphics.DrawString(SettingsData.Rows(0).Item("SchoolName"), rfont_head, rBrush, rect, sf)
        xPos += rect.Width

        sf.Alignment = StringAlignment.Far
        RectSize = e.Graphics.MeasureString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & SettingsData.Rows(0).Item("SchoolYear"), rfont_head)
        rect = New RectangleF(e.MarginBounds.Left + e.MarginBounds.Width - RectSize.Width, _
                              yPos - 25, RectSize.Width, RectSize.Height)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & SettingsData.Rows(0).Item("SchoolYear"), rfont_head, rBrush, rect, sf)
        xPos += rect.Width

        'Inserting Shcool information, -----------------------------

        'Inserting Title -----------
        yPos += (rect.Height) - yPos / 2
        ' The title goes half the top margin above the header's bottom, but never above the
        ' margin. For example, Top 100 and height 16 give 100 + 16 - 50 = 66, which is raised to
        ' 100.
        yPos = Math.Max(yPos, e.MarginBounds.Top)
        xPos = e.MarginBounds.Left
        sf.Alignment = StringAlignment.Center
        RectSize = e.Graphics.MeasureString("ΔΕΛΤΙΟ ΑΝΑΠΛΗΡΩΣΕΩΝ / ΑΛΛΑΓΩΝ ΚΑΘΗΓΗΤΩΝ", rfont_Subhead)
        rect = New RectangleF(xPos, yPos, e.MarginBounds.Width, RectSize.Height)
        e.Graphics.DrawString("ΔΕΛΤΙΟ ΑΝΑΠΛΗΡΩΣΕΩΝ / ΑΛΛΑΓΩΝ ΚΑΘΗΓΗΤΩΝ", rfont_Subhead, rBrush, rect, sf)
        xPos += rect.Width
        yPos += rect.Height

        'Inserting Title -----------
        'Inserting Title "ΗΜΕΡΑ" -----------
        xPos = e.MarginBounds.Left
        sf.Alignment = StringAlignment.Near
        rect = New RectangleF(xPos, yPos, 200, 40)

        GetDayNameByDate(DateTimePicker1.Value)

        e.Graphics.DrawString("ΗΜΕΡΑ: " & GetDayNameByDate(DateTimePicker1.Value), rfont_Small, rBrush, rect, sf)
        xPos += rect.Width
        '--------------------------------------
        ' Νέος Κώδικας για να επιλεχθεί το LastSaved του Teacher του συγκεκριμένου μαθήματος --------------
        Dim siSelect As String = "SELECT TOP(1) LastSaved FROM Substitutes WHERE dte='" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "'"
        Dim dtResults As DataTable = RunSqlAccessR(siSelect, -10, 0)

        Dim strLastSaved As String = ""

        If dtResults.Rows.Count > 0 Then
            If Not IsDBNull(dtResults.Rows(0).Item("LastSaved")) Then

                strLastSaved = CType(dtResults.Rows(0).Item("LastSaved"), Date).ToString("H:mm")
                strLastSaved = CType(dtResults.Rows(0).Item("LastSaved"), Date).ToString("dd/MM/yy H:mm")
            End If
        End If

        '--------------------------------------------------------

        sf.Alignment = StringAlignment.Far
        rect = New RectangleF(xPos, yPos, e.MarginBounds.Right - xPos, 40)

        GetDayNameByDate(DateTimePicker1.Value)

        If strLastSaved = "" Then
            e.Graphics.DrawString("ΗΜΕΡΟΜΗΝΙΑ: " & DateTimePicker1.Value.ToString("dd/MM/yyyy"), rfont_Small, rBrush, rect, sf)
        Else
            e.Graphics.DrawString("ΗΜΕΡΟΜΗΝΙΑ: " & DateTimePicker1.Value.ToString("dd/MM/yyyy") & " (Τελευταία Αλλαγή: " & strLastSaved & ")", rfont_Small, rBrush, rect, sf)

        End If

        xPos += rect.Width
        yPos += rect.Height

        ' Νέος Κώδικας για να βρώ τον "Αρχικό Καθηγητή που έλειπε και αντικαταστάθηκε" ----------------------
        If CurrPage = 1 Then


            Dim siSelect_1 As String = "SELECT FullName FROM Substitutes WHERE dte='" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "'"
            Dim dtResults_1 As DataTable = RunSqlAccessR(siSelect_1, -10, 0)


            Dim FullNames_lst As New List(Of String)
            Dim tmpstr As String
            For Each row As DataRow In dtResults_1.Rows
                If row("FullName") <> Sub_ExoBD Then
                    tmpstr = row("FullName")
                    ' Cuts the name at "Αντί" only when that word is past the first character, so
                    ' a name that starts with it is kept whole.
                    If (tmpstr.IndexOf("Αντί") > 0) Then
                        tmpstr = tmpstr.Remove(tmpstr.IndexOf("Αντί"))
                    End If
                    FullNames_lst.Add(tmpstr)
                End If
            Next


            Dim FullNames As String = ""

            For Each tmpname In FullNames_lst
                FullNames += tmpname & ", "

            Next

        End If
        ' Νέος Κώδικας για να βρώ τον "Αρχικό Καθηγητή που έλειπε και αντικαταστάθηκε" ----------------------


        'Printing Column names for absences -----------
        Dim w_A As Integer = 40 'Interval Width
        Dim w_ON As Integer = 160    'Teacher Name Width
        Dim OfsetT As Integer 'Offset for working width

        Dim HalfLine As Integer 'Print Width for names
        Dim FourthLine As Integer

        xPos = e.MarginBounds.Left

        sf.Alignment = StringAlignment.Near
        rect = New RectangleF(xPos, yPos, w_A, 20)
        e.Graphics.DrawString("Α/Α", rfont_CLS, rBrush, rect, sf)
        xPos += rect.Width

        sf.Alignment = StringAlignment.Near
        rect = New RectangleF(xPos, yPos, w_ON, 20)
        e.Graphics.DrawString("ΟΝΟΜΑ ΑΠΟΝΤΑ", rfont_CLS, rBrush, rect, sf)
        xPos += rect.Width

        Dim WorkWidth As Integer = e.MarginBounds.Right - xPos 'Available width for the periods

        DecideOrario()

        ' Each period column gets an equal share of the width left after Α/Α and the name. For
        ' example, 450 / 7 periods gives 64.
        OfsetT = CInt(WorkWidth / NoOfPer) 'Optimum width is the available width divides by number of periods


        sf.Alignment = StringAlignment.Center

        For i = 1 To NoOfPer
            rect = New RectangleF(xPos, yPos, OfsetT, 20)
            e.Graphics.DrawString(CStr(i) & "η Περίοδος", rfont_CLS, rBrush, rect, sf)

            xPos += rect.Width      'OFSET
        Next


        yPos += rect.Height

        Dim w_pr As Integer = 18 ' Margin Width

        ' Each absent teacher takes three grid rows, drawn as one block 4 * w_pr high. The margin
        ' shrinks until every block fits below the header. For example, 30 rows make 10 blocks of
        ' 72, which need 720.
        While (((dgvAbscent.RowCount \ 3) * 4 * w_pr) > e.MarginBounds.Height - yPos)  'Make Print Margin smaller if the number of entire page can't fit in one Page
            w_pr -= 1
        End While


        'Calculate Different Printing Heights According to C/Array Line position
        Dim FullLine As Integer = 4 * w_pr
        ' With w_pr 18, FullLine is 72, HalfLine 36 and FourthLine 18. A period cell in the
        ' block's first row fills the top half, the second row the next quarter, and the third row
        ' the last quarter.
        HalfLine = FullLine / 2
        FourthLine = FullLine / 4

        Dim IsRowEven As Boolean = False

        'Start Printing Data ------------------!!!!!!!!!!!!!!!!
        For Each row As DataGridViewRow In dgvAbscent.Rows
            ' Skips rows already printed on earlier pages. Only the row equal to CurrRecord is
            ' drawn, and CurrRecord then moves on by one, so rows must be visited in index order.
            If row.Index = CurrRecord Then      'To Save State of record in some instances
                CurrRecord = row.Index + 1

                'Alternating Cell Color
                If Int(row.Index / 3) Mod 2 = 0 Then
                    IsRowEven = False   'Reset Alternation
                Else
                    IsRowEven = True
                End If


                ' The page break is tested only at a block's first row, so a block is never split
                ' across pages.
                If row.Index Mod 3 = 0 Then    'First of three lines
                    If (yPos + FullLine) > e.MarginBounds.Top + e.MarginBounds.Height Then  'And is beyond the page bounds
                        e.HasMorePages = True           'Reenter the page
                        NextPage = True
                        ' Steps back so that this first row is printed again on the next page.
                        CurrRecord -= 1
                        CurrPage += 1
                        Exit Sub
                    End If
                End If

                'At every row save the beginning position (y) for the os
                Dim yPosT As Integer = yPos
                Dim yPosTemp As Integer = yPosT
                Dim HeightTemp As Integer = FullLine
                sf.LineAlignment = StringAlignment.Center       'VBCentered

                Dim RectColor As Pen = Pens.LightGray
                If IsRowEven Then
                    RectColor = Pens.White
                End If

                'Print the name and "Α/Α" if there is a name, and the periods
                Dim cl As DataGridViewColumn
                For Each cl In dgvAbscent.Columns
                    HeightTemp = FullLine

                    'COLUMNS "ΟΝΟΜΑ" and "Α/Α"
                    If cl.Name = "Όνομα" And CStr(dgvAbscent.Item(cl.Index, row.Index).Value.ToString) <> "" Then
                        RectSize = e.Graphics.MeasureString(CStr(dgvAbscent.Item(cl.Index, row.Index).Value), rfont_CLS, w_ON)

                        Dim FontSizeTemp As Integer = CInt(rfont_CLS.Size)
                        ' Shrinks the font one point at a time until the wrapped name fits the
                        ' cell height or the smallest size is reached.
                        Do While (RectSize.Height > HeightTemp) AndAlso FontSizeTemp > 1     'Until the cell can fit the text, loop to fit text
                            FontSizeTemp -= 1
                            rfont_CLS = ResizeFont(rfont_CLS, FontSizeTemp)
                            RectSize = e.Graphics.MeasureString(CStr(dgvAbscent.Item(cl.Index, row.Index).Value), rfont_CLS, w_ON)

                        Loop

                        rect = New RectangleF(e.MarginBounds.Left + w_A, yPosT, w_ON, FullLine)
                        If IsRowEven Then       'Alternating background every 3 Lines
                            e.Graphics.FillRectangle(Brushes.LightGray, rect)
                        End If

                        e.Graphics.DrawRectangle(RectColor, rect.X, rect.Y, rect.Width, rect.Height)

                        e.Graphics.DrawString(CStr(dgvAbscent.Item(cl.Index, row.Index).Value), rfont_CLS, rBrush, rect, sf)
                        ' Restores the base size so the next cell starts measuring from
                        ' FontSizeBig again.
                        rfont_CLS = ResizeFont(rfont_CLS, FontSizeBig)

                        rect = New RectangleF(e.MarginBounds.Left, yPosT, w_A, FullLine)
                        If IsRowEven Then       'Alternating background every 3 Lines
                            e.Graphics.FillRectangle(Brushes.LightGray, rect)
                        End If

                        e.Graphics.DrawRectangle(RectColor, rect.X, rect.Y, rect.Width, rect.Height)
                        ' CurrRecord has already moved past this row. For a name held in row index
                        ' 4, CurrRecord is 5 and the number printed is (5-2)\3+1 = 2.
                        e.Graphics.DrawString(CStr((CurrRecord - 2) \ 3 + 1), rfont_CLS, rBrush, rect, sf)

                    End If
                    'COLUMNS OF THE PERIODS
                    If cl.Name <> "Όνομα" Then

                        If row.Index Mod 3 = 1 Then yPosTemp = yPosT + HalfLine
                        If row.Index Mod 3 = 2 Then yPosTemp = yPosT + 3 * FourthLine

                        HeightTemp = FourthLine

                        If Val(row.Index) Mod 3 = 0 Then
                            HeightTemp = HalfLine
                        End If

                        RectSize = e.Graphics.MeasureString(dgvAbscent.Item(cl.Index, row.Index).Value.ToString, rfont_CLS, OfsetT)

                        Dim FontSizeTemp As Integer = CInt(rfont_CLS.Size)
                        Do While (RectSize.Height > HeightTemp) AndAlso FontSizeTemp > 1     'Until the cell can fit the text, loop to fit text
                            FontSizeTemp -= 1
                            rfont_CLS = ResizeFont(rfont_CLS, FontSizeTemp)
                            RectSize = e.Graphics.MeasureString(dgvAbscent.Item(cl.Index, row.Index).Value.ToString, rfont_CLS, OfsetT)

                        Loop

                        ' Period columns must be named by their period number. Column "3" is
                        ' placed at Left + 40 + 160 + 2 * OfsetT.
                        rect = New RectangleF(e.MarginBounds.Left + w_A + w_ON + (Val(cl.Name) - 1) * OfsetT, yPosTemp, OfsetT, HeightTemp)
                        If IsRowEven Then       'Alternating background every 3 Lines
                            e.Graphics.FillRectangle(Brushes.LightGray, rect)
                        End If

                        e.Graphics.DrawRectangle(RectColor, rect.X, rect.Y, rect.Width, rect.Height)
                        e.Graphics.DrawString(CStr(dgvAbscent.Item(cl.Index, row.Index).Value.ToString), rfont_CLS, rBrush, rect, sf)
                        rfont_CLS = ResizeFont(rfont_CLS, FontSizeBig)

                    End If

                Next

                'Proceed to next Y cord
                If (row.Index + 1) Mod 3 = 0 Then
                    ' yPos moves only after a block's third row, so all three rows share the same
                    ' top.
                    yPos += FullLine        'Add bottom of the last printed row
                End If

            End If

        Next      'For each Row

        Finally
            sf.Dispose()
            rfont_CLS.Dispose()
            rfont_head.Dispose()
            rfont_Subhead.Dispose()
            rfont_Small.Dispose()
            rfont_Total.Dispose()
            rfont_Title.Dispose()
        End Try


    End Sub

#End Region

    Private Function ResizeFont(ByVal oldFont As Font, ByVal newSize As Single) As Font
        Dim newFont As New Font(oldFont.Name, newSize, oldFont.Style)
        oldFont.Dispose()
        Return newFont
    End Function



    ''' <summary>
    ''' Cuts strName at the first place where each extra word appears past its first character. Each
    ''' word is tried on the original name, so the last matching word in ExtraWords decides the
    ''' result. The cuts do not add up.
    ''' </summary>
    Private Function GetTeacherNameMinusExtraWords(ByVal strName As String) As String
        'Παίρνει το όνομα του εκπαιδευτικού και αφαιρεί όλες τις περιττές λέξεις
        'πχ ΓΡΑΜΜΑΤΙΚΟΣ "στη λέξη Αντί"

        Dim retval = strName

        For Each wd In ExtraWords
            If strName.IndexOf(wd) > 0 Then
                retval = strName.Remove(strName.IndexOf(wd))
            End If
        Next

        Return retval

    End Function

    ''' <summary>
    ''' True when any extra word appears past the first character. A word at the very start does not
    ''' count, which matches GetTeacherNameMinusExtraWords.
    ''' </summary>
    Private Function NameContainsExtraWords(ByVal strName As String) As Boolean
        'Παίρνει το όνομα του εκπαιδευτικού και ελέγχει αν περιέχει περιττές λέξεις
        'πχ ΓΡΑΜΜΑΤΙΚΟΣ "στη λέξη Αντί"

        Dim retval As Boolean = False

        For Each wd In ExtraWords
            If strName.IndexOf(wd) > 0 Then
                retval = True
            End If
        Next

        Return retval

    End Function

End Class
