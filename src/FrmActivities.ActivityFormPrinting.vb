' Prints one activity record form per entry of ListOfActivitiesToPrint, spreading each student
' roster over as many pages as it needs. PrintPage runs once per page and resumes from the
' form-level fields ActivityToprintIndx (which activity), StudentToPrintIndx (which roster
' position) and PageNo (page within the current activity), which it updates before setting
' HasMorePages and returning. Each page gets the school name and year band, and only an activity's
' first page gets the category, description, supervisor and date block; every page then draws a
' bordered table of students with the activity's grade. Since only this handler advances or resets
' those fields, they must point at the first activity, first student and page 1 when a print job
' starts. Two UI handlers re-run FilterActivities when the selected student changes or the
' activities grid is re-sorted.
Partial Public Class FrmActivities
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Called once per printed page; because both loops skip entries below the stored indices, each
    ''' call continues exactly where the previous page stopped.
    ''' </summary>
    Public Sub PrintDocument3_PrintPage(ByVal sender As Object,
                                   ByVal e As System.Drawing.Printing.PrintPageEventArgs)


        ' XPosition and YPosition act as a drawing cursor: each cell moves X right by its width,
        ' and each finished row moves Y down by its height.
        Dim XPosition As Single
        XPosition = e.MarginBounds.Left
        Dim FontSize As Integer = 12
        Dim FontName As String = "Arial"
        Dim STitleFontStyle As FontStyle = FontStyle.Bold
        Dim SHeaderFontStyle As FontStyle = FontStyle.Regular
        Dim STableColumnsFontStyle As FontStyle = FontStyle.Underline Or FontStyle.Bold
        Dim SdgvCellsFontStyle As FontStyle = FontStyle.Bold

        Dim YPosition As Single
        YPosition = e.MarginBounds.Top
        Dim AreaRect As RectangleF
        Dim vSpacing As Single = 0.0


        ' All sizes derive from FontSize 12, so the header font is 9 pt and the school name font
        ' 22 pt; dgvCellsFont combines Regular (value 0) with Bold, which gives plain bold.
        Using TitleFont As New Font(FontName, FontSize, STitleFontStyle),
              SchoolNameFont As New Font(FontName, FontSize + 10, STableColumnsFontStyle),
              ColumnsFont As New Font(FontName, FontSize, STableColumnsFontStyle),
              HeaderFont As New Font(FontName, FontSize - 3, SHeaderFontStyle),
              NormalFont As New Font(FontName, FontSize, SHeaderFontStyle),
              dgvCellsFont As New Font(FontName, FontSize, SHeaderFontStyle Or SdgvCellsFontStyle)
        Dim CellBrush As Brush = Brushes.Black

        ' LineLimit keeps text that does not fit in the fixed-height boxes from spilling into the
        ' next row. One StringFormat is shared by every draw, so Alignment is set again before
        ' each use because its value carries over.
        Using sf1 As New StringFormat(StringFormatFlags.LineLimit)

        ' Counts every activity visited, whether skipped or printed, so it mirrors the position in
        ' ListOfActivitiesToPrint.
        Dim activityIndex As Integer = 0
        For Each ActivityID In ListOfActivitiesToPrint

            ' Activities before ActivityToprintIndx were completed on earlier pages and only
            ' advance the counter.
            If ActivityToprintIndx <= activityIndex Then

                ' Incremented before drawing, so later in this block it already holds the index of
                ' the next activity. For example, with three activities and this one at index 1,
                ' it becomes 2, and 2 < 3 requests another page.
                activityIndex += 1

                Dim QrySettings = (From Settings In Settings_
                        Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear"))
                ' Without a settings row, the message is shown and the handler returns without
                ' setting HasMorePages, so the job ends with this page.
                If QrySettings.Count = 0 Then
                    MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbNewLine &
                           "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε",
                           vbInformation + vbOKOnly, "Όνομα Σχολείου και Σχολική χρονιά")

                    Exit Sub
                End If


                sf1.Alignment = StringAlignment.Near
                ' The header band sits 30 units above the top margin and is split in two halves:
                ' the school name is drawn left-aligned in the left half and the school year
                ' right-aligned in the right half. It is repeated on every page.
                AreaRect = New RectangleF(XPosition, e.MarginBounds.Top - 30, CSng(e.MarginBounds.Width / 2), 22)
                e.Graphics.DrawString(QrySettings(0).SchoolName, HeaderFont, Brushes.Black, AreaRect, sf1)


                XPosition += AreaRect.Width

                sf1.Alignment = StringAlignment.Far
                AreaRect = New RectangleF(XPosition, e.MarginBounds.Top - 30, CSng(e.MarginBounds.Width / 2), 22)
                e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & QrySettings(0).SchoolYear, HeaderFont, Brushes.Black, AreaRect, sf1)

                XPosition = e.MarginBounds.Left


                ' Joins the activity to its category row. Every field below is read from
                ' gralist(0), so the ActivityID must exist and its category must be present in
                ' Activities_Categories_.
                Dim gralist = From Activity In Activities_ Join ac In Activities_Categories_ On Activity("ActCategoryID") Equals ac("Activities_CategoryID") _
                    Where CInt(Activity("ActivityID")) = ActivityID _
                    Select New With {Key .Activity = Activity, Key .ac = ac}

                Dim Activity_MainName = CStr(gralist(0).ac("Activity_MainName"))
                Dim Activity_SecondaryName = CStr(gralist(0).ac("Activity_SecondaryName"))
                Dim Activity_ThirdName = CStr(gralist(0).ac("Activity_ThirdName"))
                Dim ActName = CStr(gralist(0).Activity("ActName"))
                Dim ActDesc = CStr(gralist(0).Activity("ActDesc"))
                Dim ActPeriodStr = CStr(gralist(0).Activity("ActPeriod"))

                ' ActPeriod is stored semicolon-separated, and the first and last parts give the
                ' range. For example, "2;3;4" yields 2 and 4, and a single "3" yields 3 for both.
                Dim ActPeriodParts = Split(ActPeriodStr, ";")

                Dim ActPeriodfrom As Integer = CInt(ActPeriodParts(0))
                Dim ActPeriodto As Integer = CInt(ActPeriodParts(ActPeriodParts.Length - 1))

                Dim ActDateStr = CStr(gralist(0).Activity("ActDate"))
                ' ActDate may hold several semicolon-separated dates; only astr(0) is printed
                ' further down.
                Dim astr = Split(ActDateStr, ";")
                Dim ActReportYesNo As Boolean = CBool(gralist(0).Activity("ActRpt"))
                Dim ActReportName = CStr(gralist(0).Activity("ActRptText"))
                Dim ActTeacherName = CStr(gralist(0).Activity("ActTeacherName"))
                Dim st0 = CStr(gralist(0).Activity("ActSupervisor"))
                ' If no supervisor was recorded, the line shows the teacher who entered the
                ' activity instead.
                If st0 = "" Then st0 = "Καταχωρήθηκε από: " & ActTeacherName
                Dim ActTeachersSynd = Split(CStr(gralist(0).Activity("ActTmSynd")), ",")

                Dim Activity_DDKGrade As Integer = CInt(gralist(0).Activity("DDKGrade"))

                ' Loads every student AM linked to the activity together with its actAbscent flag.
                ' qActAms keeps all of them as the printed roster, while qPartAms keeps only rows
                ' whose flag is true.
                Dim sqlstr = "Select ActAM, actAbscent From Activities_ActAM Where ActivityID = " & ActivityID
                Dim qAMs As DataTable = CType(RunSqlAccessR(sqlstr, -10, 0), DataTable)

                Dim qActAms = (From res In qAMs Select res("ActAM")).ToList
                Dim qPartAms = (From res In qAMs Where CBool(res("actAbscent")) Select res("ActAM")).ToList

                Dim qselection As IEnumerable(Of Object)

                ' Each distinct class of the flagged students is removed from the comma-split
                ' ActTmSynd list. For example, "A1,B2,C3" with flagged students only in B2 leaves
                ' {"A1","C3"}.
                qselection = From Students In Students_ Where (qPartAms.Contains(Students("AM"))) Select Students("Class") Distinct
                For Each Clas In qselection
                    If ActTeachersSynd.Contains(CStr(Clas)) Then
                        ActTeachersSynd = (From n In ActTeachersSynd Where Not Clas = n).ToArray
                    End If
                Next

                Dim ColumnNumber As Integer = 1

                ' From here on, text that overflows its cell ends in an ellipsis; this applies to
                ' the detail block as well as the table.
                sf1.Trimming = StringTrimming.EllipsisCharacter

                Dim serial_size As Integer = 40
                Dim class_size As Integer = 80
                Dim result_size As Integer = 100
                ' The name column takes whatever width the fixed columns leave. For example, a
                ' margin width of 650 gives 650 − 40 − 80 − 100 = 430, so the four columns exactly
                ' span the margin.
                Dim AM_size As Integer = CInt((e.MarginBounds.Width - serial_size - class_size - result_size))

                If PageNo = 1 Then


                    sf1.Alignment = StringAlignment.Center
                    XPosition = e.MarginBounds.Left
                    AreaRect = New RectangleF(XPosition, YPosition, e.MarginBounds.Width, 44)
                    e.Graphics.DrawString("ΕΝΤΥΠΟ ΚΑΤΑΓΡΑΦΗΣ ΔΡΑΣΗΣ ΓΙΑ ΤΟ ΠΡΟΓΡΑΜΜΑ Δ.Δ.Κ.", dgvCellsFont, Brushes.Black, AreaRect, sf1)
                    YPosition += AreaRect.Height

                    sf1.Alignment = StringAlignment.Near
                    XPosition = e.MarginBounds.Left
                    ' The label box is 66 high while each category line is 22, so the label spans
                    ' the three category levels drawn beside it, which are indented by 0, 10 and
                    ' 20.
                    AreaRect = New RectangleF(XPosition, YPosition, 120, 66)
                    e.Graphics.DrawString("ΚΑΤΗΓΟΡΙΑ: ", dgvCellsFont, Brushes.Black, AreaRect, sf1)

                    XPosition += AreaRect.Width
                    AreaRect = New RectangleF(XPosition, YPosition, e.MarginBounds.Width - 120, 22)
                    e.Graphics.DrawString(Activity_MainName, NormalFont, Brushes.Black, AreaRect, sf1)
                    YPosition += AreaRect.Height

                    AreaRect = New RectangleF(XPosition + 10, YPosition, e.MarginBounds.Width - 130, 22)
                    e.Graphics.DrawString(Activity_SecondaryName, NormalFont, Brushes.Black, AreaRect, sf1)
                    YPosition += AreaRect.Height

                    AreaRect = New RectangleF(XPosition + 20, YPosition, e.MarginBounds.Width - 140, 44)
                    e.Graphics.DrawString(Activity_ThirdName, NormalFont, Brushes.Black, AreaRect, sf1)
                    YPosition += AreaRect.Height

                    sf1.Alignment = StringAlignment.Near
                    XPosition = e.MarginBounds.Left
                    AreaRect = New RectangleF(XPosition, YPosition, 190, 66)
                    e.Graphics.DrawString("ΠΕΡΙΓΡΑΦΗ ΔΡΑΣΗΣ: ", dgvCellsFont, Brushes.Black, AreaRect, sf1)

                    XPosition += AreaRect.Width
                    AreaRect = New RectangleF(XPosition, YPosition, e.MarginBounds.Width - 190, 66)
                    e.Graphics.DrawString(ActDesc, NormalFont, Brushes.Black, AreaRect, sf1)
                    YPosition += AreaRect.Height

                    sf1.Alignment = StringAlignment.Near
                    XPosition = e.MarginBounds.Left
                    AreaRect = New RectangleF(XPosition, YPosition, 300, 44)
                    e.Graphics.DrawString("ΥΠΕΥΘΥΝΟΙ ΚΑΘΗΓΗΤΕΣ ΔΡΑΣΗΣ: ", dgvCellsFont, Brushes.Black, AreaRect, sf1)

                    XPosition += AreaRect.Width
                    AreaRect = New RectangleF(XPosition, YPosition, e.MarginBounds.Width - 300, 44)
                    e.Graphics.DrawString(st0, NormalFont, Brushes.Black, AreaRect, sf1)
                    YPosition += AreaRect.Height

                    sf1.Alignment = StringAlignment.Near
                    XPosition = e.MarginBounds.Left
                    AreaRect = New RectangleF(XPosition, YPosition, 140, 22)
                    e.Graphics.DrawString("ΗΜΕΡΟΜΗΝΙΑ: ", dgvCellsFont, Brushes.Black, AreaRect, sf1)

                    XPosition += AreaRect.Width
                    AreaRect = New RectangleF(XPosition, YPosition, CSng(e.MarginBounds.Width / 2 - 140), 22)

                    ' CDate parses the stored text using the current culture and throws if it is
                    ' not a date. Day and month names in the output follow that culture as well.
                    e.Graphics.DrawString(CDate(astr(0)).ToString("dddd, dd MMM yyyy"), NormalFont, Brushes.Black, AreaRect, sf1)
                    XPosition += AreaRect.Width

                    sf1.Alignment = StringAlignment.Near
                    ' The signatures label takes the right half at 44 high, which leaves room
                    ' below it before the table starts.
                    AreaRect = New RectangleF(XPosition, YPosition, CSng(e.MarginBounds.Width / 2), 44)
                    e.Graphics.DrawString("ΥΠΟΓΡΑΦΕΣ: ", dgvCellsFont, Brushes.Black, AreaRect, sf1)
                    YPosition += AreaRect.Height

                End If


                ' The column header row is drawn on every page, so continuation pages stay
                ' readable on their own.
                XPosition = e.MarginBounds.Left
                sf1.Alignment = StringAlignment.Center
                AreaRect = New RectangleF(XPosition, YPosition, serial_size, 22)
                e.Graphics.DrawRectangle(Pens.Black,
                                             AreaRect.X,
                                             AreaRect.Y,
                                             AreaRect.Width,
                                             AreaRect.Height)

                e.Graphics.DrawString("Α/Α", NormalFont, Brushes.Black, AreaRect, sf1)
                XPosition += AreaRect.Width
                sf1.Alignment = StringAlignment.Center


                AreaRect = New RectangleF(XPosition, YPosition, AM_size, 22)
                e.Graphics.DrawRectangle(Pens.Black, _
                                             AreaRect.X, _
                                             AreaRect.Y, _
                                             AreaRect.Width, _
                                             AreaRect.Height)
                e.Graphics.DrawString("ΜΑΘΗΤΗΣ/ΜΑΘΗΤΡΙΑ", NormalFont, Brushes.Black, AreaRect, sf1)
                XPosition += AreaRect.Width

                sf1.Alignment = StringAlignment.Center
                AreaRect = New RectangleF(XPosition, YPosition, class_size, 22)
                e.Graphics.DrawRectangle(Pens.Black, _
                                             AreaRect.X, _
                                             AreaRect.Y, _
                                             AreaRect.Width, _
                                             AreaRect.Height)
                e.Graphics.DrawString("ΤΜΗΜΑ", NormalFont, Brushes.Black, AreaRect, sf1)
                XPosition += AreaRect.Width

                sf1.Alignment = StringAlignment.Center
                AreaRect = New RectangleF(XPosition, YPosition, result_size, 22)
                e.Graphics.DrawRectangle(Pens.Black, _
                                             AreaRect.X, _
                                             AreaRect.Y, _
                                             AreaRect.Width, _
                                             AreaRect.Height)
                e.Graphics.DrawString("ΜΟΝΑΔΕΣ", NormalFont, Brushes.Black, AreaRect, sf1)
                XPosition += AreaRect.Width

                YPosition += AreaRect.Height

                ' The roster is ordered by class, last name, first name and AM. StudentToPrintIndx
                ' is a position in this sequence, so the order must stay the same between pages.
                ' The query is re-run on each enumeration and on each Count.
                Dim studentsSelected = From Students In Students_ Where qActAms.Contains(Students("AM")) Order By Students("Class"), Students("LastName"), Students("FirstName"), Students("AM") Select AM = Students("AM"), FirstName = Students("FirstName"), LastName = Students("LastName"), [Class] = Students("Class")


                ' line counts every student walked, including skipped ones, so numbering continues
                ' across pages. For example, resuming with StudentToPrintIndx 30 prints the first
                ' row as 31.
                Dim line As Integer = 0
                For Each stud In studentsSelected


                    If StudentToPrintIndx <= line Then

                        line += 1
                        XPosition = e.MarginBounds.Left


                        sf1.Alignment = StringAlignment.Center


                        AreaRect = New RectangleF(XPosition, YPosition, serial_size, 22)
                        e.Graphics.DrawRectangle(Pens.Black,
                                                     AreaRect.X,
                                                     AreaRect.Y,
                                                     AreaRect.Width,
                                                     AreaRect.Height)

                        ' The integer is converted to its text form by late conversion, which
                        ' Option Strict Off permits.
                        e.Graphics.DrawString(line, NormalFont, CellBrush, AreaRect, sf1)
                        XPosition += AreaRect.Width

                        sf1.Alignment = StringAlignment.Near

                        AreaRect = New RectangleF(XPosition, YPosition, AM_size, 22)
                        e.Graphics.DrawRectangle(Pens.Black, _
                                                     AreaRect.X, _
                                                     AreaRect.Y, _
                                                     AreaRect.Width, _
                                                     AreaRect.Height)
                        e.Graphics.DrawString(stud.LastName & " " & stud.FirstName, NormalFont, CellBrush, AreaRect, sf1)
                        XPosition += AreaRect.Width


                        sf1.Alignment = StringAlignment.Center

                        AreaRect = New RectangleF(XPosition, YPosition, class_size, 22)
                        e.Graphics.DrawRectangle(Pens.Black, _
                                                     AreaRect.X, _
                                                     AreaRect.Y, _
                                                     AreaRect.Width, _
                                                     AreaRect.Height)
                        e.Graphics.DrawString(stud.[Class], NormalFont, CellBrush, AreaRect, sf1)
                        XPosition += AreaRect.Width


                        sf1.Alignment = StringAlignment.Center


                        AreaRect = New RectangleF(XPosition, YPosition, result_size, 22)
                        e.Graphics.DrawRectangle(Pens.Black, _
                                                     AreaRect.X, _
                                                     AreaRect.Y, _
                                                     AreaRect.Width, _
                                                     AreaRect.Height)
                        ' Every student row shows the same activity-wide grade.
                        e.Graphics.DrawString(Activity_DDKGrade, NormalFont, CellBrush, AreaRect, sf1)
                        XPosition += AreaRect.Width

                        YPosition += AreaRect.Height


                        ' A page break happens when students remain and fewer than three row
                        ' heights are left before MarginBounds.Height. For example, with rows of
                        ' 22, YPosition 950 and Height 1000, 950 + 66 ≥ 1000 breaks the page. And
                        ' evaluates both sides, so Count re-runs the query on every row.
                        If (line < studentsSelected.Count And YPosition + 3 * AreaRect.Height >= e.MarginBounds.Height) Then

                            ' One blank row is left before the footnote, which ends every page of
                            ' the table.
                            YPosition += AreaRect.Height
                            XPosition = e.MarginBounds.Left
                            sf1.Alignment = StringAlignment.Near
                            AreaRect = New RectangleF(XPosition, YPosition, e.MarginBounds.Width, 22)
                            e.Graphics.DrawString("Σημείωση: Οι μονάδες δίνονται με βάση τον Οδηγό Αξιολόγησης Μαθητή στο Δ.Δ.Κ", dgvCellsFont, Brushes.Black, AreaRect, sf1)

                            e.HasMorePages = True
                            ' Stores how many students are done, so the next call's
                            ' StudentToPrintIndx <= line test skips exactly those.
                            ' ActivityToprintIndx is left unchanged, so the same activity resumes.
                            StudentToPrintIndx = line
                            PageNo += 1
                            Exit Sub


                        End If

                    Else
                        ' Skipped students still advance line, keeping positions aligned with
                        ' StudentToPrintIndx.
                        line += 1
                    End If
                Next



                ' At the end of the roster, a blank row is followed by the same footnote.
                YPosition += AreaRect.Height

                XPosition = e.MarginBounds.Left

                sf1.Alignment = StringAlignment.Near
                AreaRect = New RectangleF(XPosition, YPosition, e.MarginBounds.Width, 22)
                e.Graphics.DrawString("Σημείωση: Οι μονάδες δίνονται με βάση τον Οδηγό Αξιολόγησης Μαθητή στο Δ.Δ.Κ", dgvCellsFont, Brushes.Black, AreaRect, sf1)

                Dim i As Integer = 0


                ' Each remaining activity starts on a fresh page with the page number and roster
                ' position reset. When the last activity finishes, the method ends without setting
                ' HasMorePages, which ends the job.
                If activityIndex < ListOfActivitiesToPrint.Length Then

                    e.HasMorePages = True
                    PageNo = 1
                    StudentToPrintIndx = 0
                    ActivityToprintIndx = activityIndex
                    Exit Sub


                End If

            Else
                ' Already printed on an earlier page; only the counter moves so positions stay
                ' aligned.
                activityIndex += 1
            End If

        Next

        End Using
        End Using

    End Sub

    ''' <summary>
    ''' Re-applies the activity filter whenever a different student is chosen.
    ''' </summary>
    Private Sub cbStudent_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbStudent.SelectedIndexChanged
        FilterActivities()
    End Sub

    ''' <summary>
    ''' Re-applies the activity filter after the grid is re-sorted.
    ''' </summary>
    Private Sub dgvActivities_Sorted(sender As Object, e As EventArgs) Handles dgvActivities.Sorted
        FilterActivities()
    End Sub
End Class
