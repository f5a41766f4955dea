' Draws the cells of one row of a printed absences overview table onto a PrintPageEventArgs page,
' with one method per group of columns: a date cell, a time cell, and a block holding a subject
' text, a taxi text and three right-aligned counts. Each method takes a starting y and the current
' y and draws only its own columns between those two heights, so printing a full row means calling
' all three with the same bounds and flags. Column positions come from the same hard-coded widths,
' repeated in each method, and the cells line up only while those widths stay identical in all
' three. The three isLastRecord flags pick the bottom rule the same way in every column, so a
' row's horizontal line runs unbroken across the page.
Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws five cells of one row, from 100 to 445 units right of the left margin: the subject
    ''' text, the taxi text, and the sinolo, parontes and apontes counts. Each cell is a rectangle
    ''' from y_start_subjects down to y, drawn right to left with dotted side lines, the shared
    ''' bottom rule and then its text. y is passed ByRef but is only read here, to get the cell
    ''' height.
    ''' </summary>
    Public Sub PrintAbsentsOverviewApontesParontesSinoloTaxiMathima_PrintPage(e As System.Drawing.Printing.PrintPageEventArgs, apontes As Integer, parontes As Integer, sinolo As Integer, taxi As String, mathima As String,
                                                               y_start_subjects As Integer, ByRef y As Integer, isLastRecord_Mathitis As Boolean, isLastRecord_Mathima As Boolean, isLastRecord_Time As Boolean)

        Dim left_margin As Single = e.MarginBounds.Left

        Dim TITLE_SIZE As Integer = 16
        Dim TEXT_SIZE As Integer = 10
        Dim DEF_FONT As String = "Arial"
        Dim FONT_BOLD As FontStyle = FontStyle.Bold
        Dim FONT_REGULAR As FontStyle = FontStyle.Regular
        Dim TITLE_FONT As FontStyle = FontStyle.Bold Or FontStyle.Underline

        Dim MEASURE_WIDTH As Single
        Dim f As Single = 0.0
        Dim i As Integer = 0

        Dim font_title As New Font(DEF_FONT, TEXT_SIZE, FONT_BOLD)
        Dim font_school_class_title As New Font(DEF_FONT, TEXT_SIZE + 10, TITLE_FONT)
        Dim font_subjects_titles As New Font(DEF_FONT, TEXT_SIZE, TITLE_FONT)
        ' font_times is Arial at TEXT_SIZE - 3, that is 7 points, and every cell in this method is
        ' drawn with it.
        Dim font_times As New Font(DEF_FONT, TEXT_SIZE - 3, FONT_REGULAR)
        Dim font_records As New Font(DEF_FONT, TEXT_SIZE, FONT_REGULAR)

        Dim brush_text As Brush = Brushes.Black

        ' LineLimit lays out only whole lines that fit the cell height, and a LineAlignment of
        ' Center centres text vertically; the horizontal Alignment is reassigned before each
        ' column below.
        Dim format_printing As New StringFormat(StringFormatFlags.LineLimit)
        format_printing.LineAlignment = StringAlignment.Center

        ' Three rule styles: a 2-unit solid black pen closes the table (and forms the date cell's
        ' left edge), a 1-unit solid black pen marks group borders, and a 1-unit dotted gray pen
        ' draws ordinary grid lines.
        Dim pen_lastline As Pen = New Pen(Color.Black)
        pen_lastline.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        pen_lastline.Width = 2
        Dim pen_borders As Pen = New Pen(Color.Black)
        pen_borders.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        pen_borders.Width = 1.0F
        Dim pen_grid As Pen = New Pen(Color.Gray)
        pen_grid.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
        pen_grid.Width = 1.0F

        ' Widths in MarginBounds units. On the page, left to right: date 60 (this variable), time
        ' 40 (date_column), subject 240 (mathiti_column), taxi 30, then three count columns of 25
        ' each. The offsets below show which variable sizes which cell, and the seven widths sum
        ' to 445.
        Dim time_for_every_10_minutes_column_number_of_boxes As Integer = 60
        Dim date_column_number_of_boxes As Integer = 40
        Dim mathiti_column_number_of_boxes As Integer = 240
        Dim missed_lectures_column_number_of_boxes As Integer = 30
        Dim justified_column_number_of_boxes As Integer = 25
        Dim non_justified_column_number_of_boxes As Integer = 25
        Dim sinolo_column_number_of_boxes As Integer = 25
        ' This is the margin width left over after the seven fixed columns, e.g. 650 - 445 = 205
        ' for a 650-wide margin area; it goes negative when MarginBounds.Width is below 445.
        Dim mathimata_column_number_of_boxes As Integer = e.MarginBounds.Width - time_for_every_10_minutes_column_number_of_boxes - date_column_number_of_boxes - mathiti_column_number_of_boxes - missed_lectures_column_number_of_boxes - justified_column_number_of_boxes - non_justified_column_number_of_boxes - sinolo_column_number_of_boxes
        ' All three names refer to the same dotted gray Pen object, so both side edges of every
        ' cell here are dotted, and none of them needs its own entry in the DisposeAll call.
        Dim pen_apontes As Pen = pen_grid
        Dim pen_parontes As Pen = pen_grid
        Dim pen_sinolo As Pen = pen_grid

        ' The subject is replaced by whatever getFixedExamSubject returns, so that result is what
        ' gets printed.
        mathima = getFixedExamSubject(mathima)


        ' The apontes cell starts at 60+40+240+30+25+25 = 420 from the margin and is 25 wide,
        ' making it the rightmost fixed column, from 420 to 445.
        MEASURE_WIDTH = e.MarginBounds.Left + (time_for_every_10_minutes_column_number_of_boxes + date_column_number_of_boxes + mathiti_column_number_of_boxes + missed_lectures_column_number_of_boxes + justified_column_number_of_boxes + non_justified_column_number_of_boxes)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ''''''''''''''''apontes  
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        format_printing.Alignment = StringAlignment.Far
        ' With Far alignment the count sits against the cell's right edge, vertically centred over
        ' the whole height y - y_start_subjects.
        Dim theRectangle2 = New RectangleF(MEASURE_WIDTH, y_start_subjects, sinolo_column_number_of_boxes, y - y_start_subjects)
        ' Neighbouring cells share these x positions (for example 420 is this cell's left edge and
        ' the parontes cell's right edge), so each inner boundary is drawn twice with the same
        ' dotted pen.
        e.Graphics.DrawLine(pen_apontes, theRectangle2.Left, theRectangle2.Top, theRectangle2.Left, theRectangle2.Bottom)
        e.Graphics.DrawLine(pen_parontes, theRectangle2.Right, theRectangle2.Top, theRectangle2.Right, theRectangle2.Bottom)
        If (isLastRecord_Time And isLastRecord_Mathima And isLastRecord_Mathitis) Then
            e.Graphics.DrawLine(pen_lastline, theRectangle2.Left, theRectangle2.Bottom, theRectangle2.Right, theRectangle2.Bottom)
        Else
            ' This is reached only when Time is not last, so the double line marks the end of a
            ' group without closing the table.
            If (isLastRecord_Mathima And isLastRecord_Mathitis) Then
                e.Graphics.DrawLine(pen_borders, theRectangle2.Left, theRectangle2.Bottom - 1, theRectangle2.Right, theRectangle2.Bottom - 1)
                e.Graphics.DrawLine(pen_borders, theRectangle2.Left, theRectangle2.Bottom + 1, theRectangle2.Right, theRectangle2.Bottom + 1)
            Else
                e.Graphics.DrawLine(pen_grid, theRectangle2.Left, theRectangle2.Bottom, theRectangle2.Right, theRectangle2.Bottom)
                If (isLastRecord_Mathitis And Not isLastRecord_Mathima) Then
                    e.Graphics.DrawLine(pen_grid, theRectangle2.Left, theRectangle2.Bottom + 2, theRectangle2.Right, theRectangle2.Bottom + 2)
                End If
            End If
        End If

        ' apontes is an Integer passed where DrawString takes a String, so VB converts it to text
        ' implicitly; the text is drawn after the rules, over them.
        e.Graphics.DrawString(apontes, font_times, Brushes.Black, theRectangle2, format_printing)
        ' The parontes cell starts at 60+40+240+30+25 = 395 and is 25 wide, ending at 420 where
        ' the apontes cell begins.
        MEASURE_WIDTH = e.MarginBounds.Left + (time_for_every_10_minutes_column_number_of_boxes + date_column_number_of_boxes + mathiti_column_number_of_boxes + missed_lectures_column_number_of_boxes + justified_column_number_of_boxes)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ''''''''''''''''parontes
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        format_printing.Alignment = StringAlignment.Far
        Dim theRectangle1 = New RectangleF(MEASURE_WIDTH, y_start_subjects, non_justified_column_number_of_boxes, y - y_start_subjects)
        e.Graphics.DrawLine(pen_apontes, theRectangle1.Left, theRectangle1.Top, theRectangle1.Left, theRectangle1.Bottom)
        e.Graphics.DrawLine(pen_parontes, theRectangle1.Right, theRectangle1.Top, theRectangle1.Right, theRectangle1.Bottom)
        If (isLastRecord_Time And isLastRecord_Mathima And isLastRecord_Mathitis) Then
            e.Graphics.DrawLine(pen_lastline, theRectangle1.Left, theRectangle1.Bottom, theRectangle1.Right, theRectangle1.Bottom)
        Else
            If (isLastRecord_Mathima And isLastRecord_Mathitis) Then
                e.Graphics.DrawLine(pen_borders, theRectangle1.Left, theRectangle1.Bottom - 1, theRectangle1.Right, theRectangle1.Bottom - 1)
                e.Graphics.DrawLine(pen_borders, theRectangle1.Left, theRectangle1.Bottom + 1, theRectangle1.Right, theRectangle1.Bottom + 1)
            Else
                e.Graphics.DrawLine(pen_grid, theRectangle1.Left, theRectangle1.Bottom, theRectangle1.Right, theRectangle1.Bottom)
                If (isLastRecord_Mathitis And Not isLastRecord_Mathima) Then
                    e.Graphics.DrawLine(pen_grid, theRectangle1.Left, theRectangle1.Bottom + 2, theRectangle1.Right, theRectangle1.Bottom + 2)
                End If
            End If
        End If

        ' The Far alignment set just above right-aligns this count, like apontes, and it is also
        ' vertically centred.
        e.Graphics.DrawString(parontes, font_times, Brushes.Black, theRectangle1, format_printing)

        ' The sinolo cell starts at 60+40+240+30 = 370 and uses the 25 width in justified_column,
        ' spanning 370 to 395.
        MEASURE_WIDTH = e.MarginBounds.Left + (time_for_every_10_minutes_column_number_of_boxes + date_column_number_of_boxes + mathiti_column_number_of_boxes + missed_lectures_column_number_of_boxes)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ''''''''''''''''sinolo
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        format_printing.Alignment = StringAlignment.Far
        Dim theRectangle3 = New RectangleF(MEASURE_WIDTH, y_start_subjects, justified_column_number_of_boxes, y - y_start_subjects)
        e.Graphics.DrawLine(pen_apontes, theRectangle3.Left, theRectangle3.Top, theRectangle3.Left, theRectangle3.Bottom)
        e.Graphics.DrawLine(pen_parontes, theRectangle3.Right, theRectangle3.Top, theRectangle3.Right, theRectangle3.Bottom)
        If (isLastRecord_Time And isLastRecord_Mathima And isLastRecord_Mathitis) Then
            e.Graphics.DrawLine(pen_lastline, theRectangle3.Left, theRectangle3.Bottom, theRectangle3.Right, theRectangle3.Bottom)
        Else
            If (isLastRecord_Mathima And isLastRecord_Mathitis) Then
                e.Graphics.DrawLine(pen_borders, theRectangle3.Left, theRectangle3.Bottom - 1, theRectangle3.Right, theRectangle3.Bottom - 1)
                e.Graphics.DrawLine(pen_borders, theRectangle3.Left, theRectangle3.Bottom + 1, theRectangle3.Right, theRectangle3.Bottom + 1)
            Else
                e.Graphics.DrawLine(pen_grid, theRectangle3.Left, theRectangle3.Bottom, theRectangle3.Right, theRectangle3.Bottom)
                If (isLastRecord_Mathitis And Not isLastRecord_Mathima) Then
                    e.Graphics.DrawLine(pen_grid, theRectangle3.Left, theRectangle3.Bottom + 2, theRectangle3.Right, theRectangle3.Bottom + 2)
                End If
            End If
        End If

        ' This count is drawn right-aligned too, since Alignment is still Far.
        e.Graphics.DrawString(sinolo, font_times, Brushes.Black, theRectangle3, format_printing)
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ''''''''''''''apontes_parontes_sinolo' 
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        MEASURE_WIDTH = e.MarginBounds.Left + (time_for_every_10_minutes_column_number_of_boxes + date_column_number_of_boxes + mathiti_column_number_of_boxes)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ''''''''''''''''taxi 
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        format_printing.Alignment = StringAlignment.Center
        ' The taxi cell spans 340 to 370 (offset 60+40+240, width 30); Alignment was just set to
        ' Center, so the taxi text is centred both ways.
        Dim theRectangle5 = New RectangleF(MEASURE_WIDTH, y_start_subjects, missed_lectures_column_number_of_boxes, y - y_start_subjects)
        e.Graphics.DrawLine(pen_apontes, theRectangle5.Left, theRectangle5.Top, theRectangle5.Left, theRectangle5.Bottom)
        e.Graphics.DrawLine(pen_parontes, theRectangle5.Right, theRectangle5.Top, theRectangle5.Right, theRectangle5.Bottom)
        If (isLastRecord_Time And isLastRecord_Mathima And isLastRecord_Mathitis) Then
            e.Graphics.DrawLine(pen_lastline, theRectangle5.Left, theRectangle5.Bottom, theRectangle5.Right, theRectangle5.Bottom)
        Else
            If (isLastRecord_Mathima And isLastRecord_Mathitis) Then
                e.Graphics.DrawLine(pen_borders, theRectangle5.Left, theRectangle5.Bottom - 1, theRectangle5.Right, theRectangle5.Bottom - 1)
                e.Graphics.DrawLine(pen_borders, theRectangle5.Left, theRectangle5.Bottom + 1, theRectangle5.Right, theRectangle5.Bottom + 1)
            Else
                e.Graphics.DrawLine(pen_grid, theRectangle5.Left, theRectangle5.Bottom, theRectangle5.Right, theRectangle5.Bottom)
                If (isLastRecord_Mathitis And Not isLastRecord_Mathima) Then
                    e.Graphics.DrawLine(pen_grid, theRectangle5.Left, theRectangle5.Bottom + 2, theRectangle5.Right, theRectangle5.Bottom + 2)
                End If
            End If
        End If

        ' The taxi text is drawn as given; with LineLimit, text needing more lines than the cell
        ' height holds is cut back to the whole lines that fit.
        e.Graphics.DrawString(taxi, font_times, Brushes.Black, theRectangle5, format_printing)
        ' The subject cell starts after the date (60) and time (40) cells, at 100, and is 240
        ' wide, ending at 340 where the taxi cell begins.
        MEASURE_WIDTH = e.MarginBounds.Left + time_for_every_10_minutes_column_number_of_boxes + date_column_number_of_boxes
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ''''''''''''''''subject 
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        format_printing.Alignment = StringAlignment.Near

        ' Near alignment left-aligns the subject; this cell's dotted left edge at 100 falls on the
        ' same x as the time cell's dotted right edge.
        Dim theRectangle = New RectangleF(MEASURE_WIDTH, y_start_subjects, mathiti_column_number_of_boxes, y - y_start_subjects)
        e.Graphics.DrawLine(pen_apontes, theRectangle.Left, theRectangle.Top, theRectangle.Left, theRectangle.Bottom)
        e.Graphics.DrawLine(pen_parontes, theRectangle.Right, theRectangle.Top, theRectangle.Right, theRectangle.Bottom)
        If (isLastRecord_Time And isLastRecord_Mathima And isLastRecord_Mathitis) Then
            e.Graphics.DrawLine(pen_lastline, theRectangle.Left, theRectangle.Bottom, theRectangle.Right, theRectangle.Bottom)
        Else
            If (isLastRecord_Mathima And isLastRecord_Mathitis) Then
                e.Graphics.DrawLine(pen_borders, theRectangle.Left, theRectangle.Bottom - 1, theRectangle.Right, theRectangle.Bottom - 1)
                e.Graphics.DrawLine(pen_borders, theRectangle.Left, theRectangle.Bottom + 1, theRectangle.Right, theRectangle.Bottom + 1)
            Else
                e.Graphics.DrawLine(pen_grid, theRectangle.Left, theRectangle.Bottom, theRectangle.Right, theRectangle.Bottom)
                If (isLastRecord_Mathitis And Not isLastRecord_Mathima) Then
                    e.Graphics.DrawLine(pen_grid, theRectangle.Left, theRectangle.Bottom + 2, theRectangle.Right, theRectangle.Bottom + 2)
                End If
            End If
        End If

        ' This prints the adjusted subject from getFixedExamSubject rather than the argument as it
        ' was received.
        e.Graphics.DrawString(mathima, font_times, Brushes.Black, theRectangle, format_printing)

        ' The fonts, StringFormat and pens are created anew on every call and handed to DisposeAll
        ' here; Brushes.Black is a shared library brush and is not included.
        DisposeAll(font_title, font_school_class_title, font_subjects_titles, font_times, font_records, format_printing, pen_lastline, pen_borders, pen_grid)
    End Sub
    ''' <summary>
    ''' Draws the time cell of a row, 40 units wide from 60 to 100 right of the left margin and from
    ''' y_start_times down to y, with the time printed in 24-hour HH:mm form. It repeats the layout
    ''' values and bottom-rule logic of the other methods so its lines meet theirs.
    ''' </summary>
    Public Sub PrintAbsentsOverviewTime_PrintPage(e As System.Drawing.Printing.PrintPageEventArgs, stTm As String, y_start_times As Integer, ByRef y As Integer, isLastRecord_Mathitis As Boolean, isLastRecord_Mathima As Boolean, isLastRecord_Time As Boolean)
        Dim left_margin As Single = e.MarginBounds.Left

        Dim TITLE_SIZE As Integer = 16
        Dim TEXT_SIZE As Integer = 10
        Dim DEF_FONT As String = "Arial"
        Dim FONT_BOLD As FontStyle = FontStyle.Bold
        Dim FONT_REGULAR As FontStyle = FontStyle.Regular
        Dim TITLE_FONT As FontStyle = FontStyle.Bold Or FontStyle.Underline

        Dim MEASURE_WIDTH As Single
        Dim f As Single = 0.0
        Dim i As Integer = 0

        Dim font_title As New Font(DEF_FONT, TEXT_SIZE, FONT_BOLD)
        Dim font_school_class_title As New Font(DEF_FONT, TEXT_SIZE + 10, TITLE_FONT)
        Dim font_subjects_titles As New Font(DEF_FONT, TEXT_SIZE, TITLE_FONT)
        Dim font_times As New Font(DEF_FONT, TEXT_SIZE - 3, FONT_REGULAR)
        Dim font_records As New Font(DEF_FONT, TEXT_SIZE, FONT_REGULAR)

        Dim brush_text As Brush = Brushes.Black

        Dim format_printing As New StringFormat(StringFormatFlags.LineLimit)
        format_printing.LineAlignment = StringAlignment.Center

        Dim pen_lastline As Pen = New Pen(Color.Black)
        pen_lastline.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        pen_lastline.Width = 2
        Dim pen_borders As Pen = New Pen(Color.Black)
        pen_borders.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        pen_borders.Width = 1.0F
        Dim pen_grid As Pen = New Pen(Color.Gray)
        pen_grid.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
        pen_grid.Width = 1.0F

        Dim time_for_every_10_minutes_column_number_of_boxes As Integer = 60
        Dim date_column_number_of_boxes As Integer = 40
        Dim mathiti_column_number_of_boxes As Integer = 240
        Dim missed_lectures_column_number_of_boxes As Integer = 30
        Dim justified_column_number_of_boxes As Integer = 25
        Dim non_justified_column_number_of_boxes As Integer = 25
        Dim sinolo_column_number_of_boxes As Integer = 25
        Dim mathimata_column_number_of_boxes As Integer = e.MarginBounds.Width - time_for_every_10_minutes_column_number_of_boxes - date_column_number_of_boxes - mathiti_column_number_of_boxes - missed_lectures_column_number_of_boxes - justified_column_number_of_boxes - non_justified_column_number_of_boxes - sinolo_column_number_of_boxes

        ' The offset of 60 places this cell right after the date cell; the width used below is
        ' date_column_number_of_boxes, 40, not the 60 used in the offset.
        MEASURE_WIDTH = e.MarginBounds.Left + (time_for_every_10_minutes_column_number_of_boxes)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ''''''''''''''''Time for every 10 minutes 
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        format_printing.Alignment = StringAlignment.Near

        Dim theRectangle = New RectangleF(MEASURE_WIDTH, y_start_times, date_column_number_of_boxes, y - y_start_times)
        ' The left edge is solid black, on the same x as the date cell's solid right edge. The
        ' right edge is dotted gray, matching the subject cell's left edge at 100.
        e.Graphics.DrawLine(pen_borders, theRectangle.Left, theRectangle.Top, theRectangle.Left, theRectangle.Bottom)
        e.Graphics.DrawLine(pen_grid, theRectangle.Right, theRectangle.Top, theRectangle.Right, theRectangle.Bottom)
        ' The same three-flag choice of bottom rule as in every other cell keeps the row's
        ' horizontal line continuous across the date, time and subject columns.
        If (isLastRecord_Time And isLastRecord_Mathima And isLastRecord_Mathitis) Then
            e.Graphics.DrawLine(pen_lastline, theRectangle.Left, theRectangle.Bottom, theRectangle.Right, theRectangle.Bottom)
        Else
            If (isLastRecord_Mathima And isLastRecord_Mathitis) Then
                e.Graphics.DrawLine(pen_borders, theRectangle.Left, theRectangle.Bottom - 1, theRectangle.Right, theRectangle.Bottom - 1)
                e.Graphics.DrawLine(pen_borders, theRectangle.Left, theRectangle.Bottom + 1, theRectangle.Right, theRectangle.Bottom + 1)
            Else
                e.Graphics.DrawLine(pen_grid, theRectangle.Left, theRectangle.Bottom, theRectangle.Right, theRectangle.Bottom)
                If (isLastRecord_Mathitis And Not isLastRecord_Mathima) Then
                    e.Graphics.DrawLine(pen_grid, theRectangle.Left, theRectangle.Bottom + 2, theRectangle.Right, theRectangle.Bottom + 2)
                End If
            End If
        End If

        ' CDate parses stTm by the current culture and throws InvalidCastException when it can't
        ' be read as a date or time; "14:05:00" prints as 14:05, and any date part is dropped by
        ' the HH:mm format.
        e.Graphics.DrawString(CDate(stTm).ToString("HH:mm"), font_times, Brushes.Black, theRectangle, format_printing)

        ' Every Font, StringFormat and Pen built in this call is passed to DisposeAll, as in the
        ' other two methods.
        DisposeAll(font_title, font_school_class_title, font_subjects_titles, font_times, font_records, format_printing, pen_lastline, pen_borders, pen_grid)
    End Sub
    ''' <summary>
    ''' Draws the leftmost cell of a row, the date, 60 units wide at the left margin and from
    ''' y_start_date down to y, printed as day/month/year. Its left edge uses the 2-unit pen, so
    ''' this method draws the table's outer left border.
    ''' </summary>
    Public Sub PrintAbsentsOverviewDate_PrintPage(e As System.Drawing.Printing.PrintPageEventArgs, stDt As String, y_start_date As Integer, ByRef y As Integer, isLastRecord_Mathitis As Boolean, isLastRecord_Mathima As Boolean, isLastRecord_Time As Boolean)

        Dim left_margin As Single = e.MarginBounds.Left

        Dim TITLE_SIZE As Integer = 16
        Dim TEXT_SIZE As Integer = 10
        Dim DEF_FONT As String = "Arial"
        Dim FONT_BOLD As FontStyle = FontStyle.Bold
        Dim FONT_REGULAR As FontStyle = FontStyle.Regular
        Dim TITLE_FONT As FontStyle = FontStyle.Bold Or FontStyle.Underline

        Dim MEASURE_WIDTH As Single
        Dim f As Single = 0.0
        Dim i As Integer = 0

        Dim font_title As New Font(DEF_FONT, TEXT_SIZE, FONT_BOLD)
        Dim font_school_class_title As New Font(DEF_FONT, TEXT_SIZE + 10, TITLE_FONT)
        Dim font_subjects_titles As New Font(DEF_FONT, TEXT_SIZE, TITLE_FONT)
        Dim font_times As New Font(DEF_FONT, TEXT_SIZE - 3, FONT_REGULAR)
        Dim font_records As New Font(DEF_FONT, TEXT_SIZE, FONT_REGULAR)

        Dim brush_text As Brush = Brushes.Black

        Dim format_printing As New StringFormat(StringFormatFlags.LineLimit)
        format_printing.LineAlignment = StringAlignment.Center

        Dim pen_lastline As Pen = New Pen(Color.Black)
        pen_lastline.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        pen_lastline.Width = 2
        Dim pen_borders As Pen = New Pen(Color.Black)
        pen_borders.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        pen_borders.Width = 1.0F
        Dim pen_grid As Pen = New Pen(Color.Gray)
        pen_grid.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
        pen_grid.Width = 1.0F

        Dim time_for_every_10_minutes_column_number_of_boxes As Integer = 60
        Dim date_column_number_of_boxes As Integer = 40
        Dim mathiti_column_number_of_boxes As Integer = 240
        Dim missed_lectures_column_number_of_boxes As Integer = 30
        Dim justified_column_number_of_boxes As Integer = 25
        Dim non_justified_column_number_of_boxes As Integer = 25
        Dim sinolo_column_number_of_boxes As Integer = 25
        Dim mathimata_column_number_of_boxes As Integer = e.MarginBounds.Width - time_for_every_10_minutes_column_number_of_boxes - date_column_number_of_boxes - mathiti_column_number_of_boxes - missed_lectures_column_number_of_boxes - justified_column_number_of_boxes - non_justified_column_number_of_boxes - sinolo_column_number_of_boxes

        ' There is no column offset here: the date cell starts exactly at MarginBounds.Left and,
        ' with the 60 width, spans 0 to 60 relative to the margin.
        MEASURE_WIDTH = e.MarginBounds.Left
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ''''''''''''''''Dates 
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        format_printing.Alignment = StringAlignment.Near

        Dim theRectangle = New RectangleF(MEASURE_WIDTH, y_start_date, time_for_every_10_minutes_column_number_of_boxes, y - y_start_date)
        ' The thick left edge is the table's outer border. The solid right edge at 60 coincides
        ' with the time cell's solid left edge, so that boundary is drawn solid twice.
        e.Graphics.DrawLine(pen_lastline, theRectangle.Left, theRectangle.Top, theRectangle.Left, theRectangle.Bottom)
        e.Graphics.DrawLine(pen_borders, theRectangle.Right, theRectangle.Top, theRectangle.Right, theRectangle.Bottom)
        ' When all three flags are set, the thick bottom line drawn here meets the thick left edge
        ' at the table's lower-left corner.
        If (isLastRecord_Time And isLastRecord_Mathima And isLastRecord_Mathitis) Then
            e.Graphics.DrawLine(pen_lastline, theRectangle.Left, theRectangle.Bottom, theRectangle.Right, theRectangle.Bottom)
        Else
            If (isLastRecord_Mathima And isLastRecord_Mathitis) Then
                e.Graphics.DrawLine(pen_borders, theRectangle.Left, theRectangle.Bottom - 1, theRectangle.Right, theRectangle.Bottom - 1)
                e.Graphics.DrawLine(pen_borders, theRectangle.Left, theRectangle.Bottom + 1, theRectangle.Right, theRectangle.Bottom + 1)
            Else
                e.Graphics.DrawLine(pen_grid, theRectangle.Left, theRectangle.Bottom, theRectangle.Right, theRectangle.Bottom)
                If (isLastRecord_Mathitis And Not isLastRecord_Mathima) Then
                    e.Graphics.DrawLine(pen_grid, theRectangle.Left, theRectangle.Bottom + 2, theRectangle.Right, theRectangle.Bottom + 2)
                End If
            End If
        End If

        ' In the custom format dd/MM/yyyy the slash stands for the current culture's date
        ' separator, so a culture using dots prints dots instead; CDate throws
        ' InvalidCastException when stDt can't be parsed.
        e.Graphics.DrawString(CDate(stDt).ToString("dd/MM/yyyy"), font_times, Brushes.Black, theRectangle, format_printing)

        ' The per-call drawing objects go to DisposeAll here, just as at the end of the time and
        ' subject methods.
        DisposeAll(font_title, font_school_class_title, font_subjects_titles, font_times, font_records, format_printing, pen_lastline, pen_borders, pen_grid)
    End Sub

End Class
