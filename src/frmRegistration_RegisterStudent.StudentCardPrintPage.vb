' Prints a student's registration record across up to three pages, one page per call of the
' PrintPage handler below. The form-level PageNo counter picks which page to draw and is advanced
' here, so it must be 1 when a print job starts. Page 1 is drawn inline from the student row, the
' photo, three Settings flags and the extra-info rows. Page 2 is drawn by three PrintP2 calls, and
' page 3 by PrintCustomFieldsPage. A single StringFormat and a moving X/Y cursor carry alignment
' and position from one drawn field to the next.
Imports System.Drawing.Printing

Partial Public Class frmRegistration_RegisterStudent
    Inherits Form

    ''' <summary>
    ''' Has the PrintPageEventHandler signature, so the print framework calls it once per page until
    ''' e.HasMorePages comes back False. Nothing persists between calls except the PageNo field and
    ''' _StudentID. Every query result and local such as AM is rebuilt on each call, which is why
    ''' page 3 queries AM again.
    ''' </summary>
    Public Sub PrintDocument2_PrintPage(sender As Object, e As PrintPageEventArgs)
        Dim Sql As String
        Dim dt As DataTable
        ' X and Y are the drawing cursor, in the same units as MarginBounds. Each field advances X
        ' by the width of the rectangle just used, and each row advances Y by its height, then X
        ' returns to the left margin.
        Dim X As Single = e.MarginBounds.Left
        ' The base size of 12 is also the source of the derived sizes 22 (FontSize + 10) and 9
        ' (FontSize - 3) below.
        Dim FontSize As Integer = 12
        Dim FontFamilyName As String = "Arial"
        Dim FontStyleNorm As FontStyle = FontStyle.Regular
        Dim FontStyleBold As FontStyle = FontStyle.Bold
        Dim FontStyleBoldUnder As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim Y As Single = e.MarginBounds.Top
        Dim collectTotalHeight As Single = 0
        Dim PrintFont As Font = New Font(FontFamilyName, FontSize, FontStyleBold)
        Dim PrintFontMainTitle As Font = New Font("Arial", 18, FontStyle.Regular)
        Dim PrintFontMainTitleBold As Font = New Font("Arial", 18, FontStyle.Bold)
        Dim PrintFontMainSubTitles As Font = New Font("Arial", 14, FontStyle.Bold)
        Dim PrintFontTiny As Font = New Font("Arial", 10, FontStyle.Regular)
        Dim PrintFontTinyBoldItalic As Font = New Font("Arial", 10, FontStyle.Bold Or FontStyle.Italic)
        Dim PrintFontBoldUnderline As Font = New Font(FontFamilyName, FontSize + 10, FontStyleBoldUnder)
        Dim PrintFontBoldUnderlineSmall As Font = New Font(FontFamilyName, FontSize, FontStyleBoldUnder)
        Dim PrintFontNorm As Font = New Font(FontFamilyName, FontSize, FontStyleNorm)
        Dim PrintFontNormSmaller As Font = New Font(FontFamilyName, FontSize - 3, FontStyleNorm)
        Dim OutBrush As Brush = Brushes.Black
        Dim PageCounter As Integer = 1
        Dim PRectangle As RectangleF
        Dim SF As StringFormat
        Dim HorCntr As Integer
        ' LineLimit keeps only whole lines that fit the rectangle, and EllipsisCharacter marks
        ' cut-off text with "…". Long values are clipped to their cell and do not spill into the
        ' next field. This one StringFormat is mutated throughout, so each block sets Alignment
        ' before drawing rather than relying on the previous state.
        SF = New StringFormat(StringFormatFlags.LineLimit)
        With SF
            .Trimming = StringTrimming.EllipsisCharacter
            .LineAlignment = StringAlignment.Center
        End With
        ' PageNo acts as the page state. 1 draws the personal record and moves to 2. 2 draws the
        ' PrintP2 blocks and moves to 3 only if a setting asks for custom fields. Any other value
        ' draws the custom-fields page.
        If PageNo = 1 Then
            Dim dt_Settings As DataTable
            Sql = "SELECT SchoolName FROM Settings"
            ' Only the row count is checked. With no Settings row, the message box is shown and
            ' nothing else is drawn. HasMorePages then stays at its default and PageNo stays 1, so
            ' the job ends after this page.
            dt_Settings = RunSqlAccessR(Sql, -10, 0)
            If dt_Settings.Rows.Count = 0 Then
                MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbNewLine & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            Else
                'Draw School name
                SF.Alignment = StringAlignment.Near
                ' The school name is drawn in a 22-high strip across the full margin width,
                ' starting at the top-left margin.
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width, 22)
                e.Graphics.DrawString(dt_Settings.Rows(0)("SchoolName"), PrintFontMainTitle, Brushes.Black, PRectangle, SF)

                Dim AM As String
                Dim tmpDt As DataTable
                Sql = "SELECT tblRegistration_StudentsID
      ,AM
      ,ID
      ,Sex
      ,LastName
      ,FirstName
      ,FatherName
      ,MotherName
      ,BirthPlace
      ,DateOfBirth
      ,Citizenship
      ,ReligiousStatus
      ,Refugee
      ,RefFrom
      ,RefID
      ,StMobNo
      ,stEmail
      ,Nationality
      ,OMP
      ,HomeAddress
      ,PostalCode
      ,TownVillage
      ,HomeLandLine
      ,F_Profession
      ,F_Education
      ,F_Origin
      ,F_Origin_Town
      ,F_WorkAddress
      ,F_WorkPhone
      ,F_Email
      ,F_MobPhone
      ,M_Profession
      ,M_Education
      ,M_Origin
      ,M_Origin_Town
      ,M_WorkAddress
      ,M_WorkPhone
      ,M_Email
      ,M_MobPhone
      ,NoOfChildren
      ,NoOfMarriedChildren
      ,DefaultTel
      ,StudentWorks
      ,StudentWorkInfo
      ,PrivateLessons
      ,HasHisOwnRoom
      ,Exclude
  FROM tblRegistration_Students
  WHERE tblRegistration_StudentsID=" & _StudentID
                ' All student fields below are read from Rows(0), so _StudentID must match exactly
                ' one existing row, or this line throws. AM from this row is the key used to look
                ' up the photo and the extra-info rows.
                tmpDt = RunSqlAccessR(Sql, -10, 0)
                AM = tmpDt.Rows(0)("AM")
                'Image size
                Dim ImageSize() As Integer = {138, 179}
                ' The photo frame is 138 by 179, right-aligned to the right margin and top-aligned
                ' with the top margin. With a right margin at 750, it spans X 612 to 750. The
                ' frame is outlined first, so it is visible whether or not a photo exists.
                PRectangle = New RectangleF(e.MarginBounds.Right - ImageSize(0), Y, ImageSize(0), ImageSize(1))
                e.Graphics.DrawRectangle(Pens.Black, PRectangle.Left, PRectangle.Top, PRectangle.Width, PRectangle.Height)
                ' AM is concatenated straight into the SQL text, so the query works as written
                ' only when AM holds a value that is valid unquoted in SQL.
                Sql = "SELECT Photo FROM Students WHERE AM=" & AM
                dt = RunSqlAccessR(Sql, -10, 0)
                Dim imageBytes As Byte()
                ' A missing Students row and a DBNull Photo both fall through to the text
                ' placeholder inside the frame.
                If dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0)("Photo")) Then
                    imageBytes = dt.Rows(0)("Photo")
                    If imageBytes IsNot Nothing Then
                        ' The stream wraps the photo bytes. The Write call copies the same bytes
                        ' over the same buffer, so the content is unchanged. Rewinding to 0 is
                        ' what lets Image.FromStream read the image from its first byte.
                        Using ms As New IO.MemoryStream(imageBytes, 0, imageBytes.Length)
                            ms.Write(imageBytes, 0, imageBytes.Length)
                            ms.Position = 0
                            'Draw picture setting it into Rectangle
                            Using img As Image = Image.FromStream(ms, True)
                                e.Graphics.DrawImage(img, PRectangle)
                            End Using
                        End Using
                    End If
                Else
                    e.Graphics.DrawString("Φωτογραφία", PrintFontTiny, Brushes.Black, PRectangle, SF)
                End If
                ' Moves the cursor below the photo frame, so the body of the record starts under
                ' the tallest element in the header band.
                Y += PRectangle.Height

                SF.Alignment = StringAlignment.Center
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width, 22)
                'Draw Main document title
                PRectangle = New RectangleF(X, e.MarginBounds.Top + 0, e.MarginBounds.Width, Y)
                e.Graphics.DrawString("ΑΤΟΜΙΚΟ ΔΕΛΤΙΟ", PrintFontMainTitleBold, Brushes.Black, PRectangle, SF)

                ' Adds a blank 22-high gap between the header band and the first section bar.
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width, 22)
                Y += PRectangle.Height

                'Draw : στοιχεία μαθητή
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width, 28)
                ' Section bars are a 28-high light gray fill across the full width. The letter
                ' goes in a 30-wide cell, and the heading text is drawn over the bar from X + 30.
                e.Graphics.FillRectangle(Brushes.LightGray, PRectangle.Left, PRectangle.Top, PRectangle.Width, PRectangle.Height)
                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 30, 28)
                e.Graphics.DrawString("A.", PrintFontMainSubTitles, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, 300, 28)
                e.Graphics.DrawString("Στοιχεία μαθητή/μαθήτριας: ", PrintFontMainSubTitles, Brushes.Black, PRectangle, SF)
                X = e.MarginBounds.Left
                Y += PRectangle.Height

                ' Adds an 11-high spacer under the section bar. Only Y is advanced and nothing is
                ' drawn.
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width, 11)
                Y += PRectangle.Height

                SF.Alignment = StringAlignment.Near
                ' Every data row starts with this empty 30-wide cell, which indents labels to line
                ' up with the section heading text rather than its letter.
                PRectangle = New RectangleF(X, Y, 30, 20)
                X += PRectangle.Width
                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 75, 20)
                e.Graphics.DrawString("Επώνυμο: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                ' The two-column split point, measured from the left margin. With a 650 width: 5 *
                ' 620 / 8 = 387.5, which the Integer assignment rounds to 388.
                HorCntr = 5 * (e.MarginBounds.Width - 30) / 8
                ' The first value is sized so it ends exactly at Left + HorCntr. With Left = 100,
                ' X = 205 here, so the width is 388 - 205 + 100 = 283. The second label therefore
                ' always starts at the same column, whatever the first label's width.
                PRectangle = New RectangleF(X, Y, HorCntr - X + e.MarginBounds.Left, 20)
                e.Graphics.DrawString(tmpDt.Rows(0)("LastName"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, 55, 20)
                e.Graphics.DrawString("Όνομα: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                ' The last value in a row takes whatever is left up to the right margin: Width - X
                ' + Left.
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width - X + e.MarginBounds.Left, 20)
                e.Graphics.DrawString(tmpDt.Rows(0)("FirstName"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = e.MarginBounds.Left
                Y += PRectangle.Height

                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 30, 20)
                X += PRectangle.Width
                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 105, 20)
                ' Rows that follow use the same pattern: a fixed-width label, a value up to the
                ' HorCntr column, a second label, and a value to the right margin. Only the label
                ' widths differ, sized to each Greek caption.
                e.Graphics.DrawString("Όνομα πατέρα: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, HorCntr - X + e.MarginBounds.Left, 20)
                e.Graphics.DrawString(tmpDt.Rows(0)("FatherName"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, 115, 20)
                e.Graphics.DrawString("Όνομα μητέρας: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width - X + e.MarginBounds.Left, 20)
                e.Graphics.DrawString(tmpDt.Rows(0)("MotherName"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = e.MarginBounds.Left
                Y += PRectangle.Height

                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 30, 20)
                X += PRectangle.Width
                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 115, 20)
                e.Graphics.DrawString("Τόπος γέννησης: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, HorCntr - X + e.MarginBounds.Left, 20)
                e.Graphics.DrawString(tmpDt.Rows(0)("BirthPlace"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, 130, 20)
                e.Graphics.DrawString("Ημερομ. γέννησης: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width - X + e.MarginBounds.Left, 20)
                ' CDate needs DateOfBirth to hold a date value. It is printed as
                ' day/month/four-digit year.
                e.Graphics.DrawString(CDate(tmpDt.Rows(0)("DateOfBirth")).ToString("dd/MM/yyyy"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = e.MarginBounds.Left
                Y += PRectangle.Height

                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 30, 20)
                X += PRectangle.Width
                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 130, 20)
                e.Graphics.DrawString("Εκτοπισμένος από: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, HorCntr - X + e.MarginBounds.Left, 20)
                ' The refugee-origin value is printed as stored. The Refugee flag selected in the
                ' query is not consulted here.
                e.Graphics.DrawString(tmpDt.Rows(0)("RefFrom"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, 85, 20)
                e.Graphics.DrawString("Θρήσκευμα: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width - X + e.MarginBounds.Left, 20)
                e.Graphics.DrawString(tmpDt.Rows(0)("ReligiousStatus"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = e.MarginBounds.Left
                Y += PRectangle.Height

                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 30, 20)
                X += PRectangle.Width
                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 160, 20)
                e.Graphics.DrawString("Αρ. προσφ. ταυτότητας: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, HorCntr - X + e.MarginBounds.Left, 20)
                e.Graphics.DrawString(tmpDt.Rows(0)("RefID"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, 205, 20)
                e.Graphics.DrawString("Αριθμός Πολιτικής Ταυτότητας: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width - X + e.MarginBounds.Left, 20)
                e.Graphics.DrawString(tmpDt.Rows(0)("ID"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = e.MarginBounds.Left
                Y += PRectangle.Height

                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 30, 20)
                X += PRectangle.Width
                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 150, 20)
                e.Graphics.DrawString("Κιν. τηλέφωνο μαθητή: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, HorCntr - X + e.MarginBounds.Left, 20)
                e.Graphics.DrawString(tmpDt.Rows(0)("StMobNo"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, 90, 20)
                e.Graphics.DrawString("Υπηκοότητα: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width - X + e.MarginBounds.Left, 20)
                e.Graphics.DrawString(tmpDt.Rows(0)("Citizenship"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = e.MarginBounds.Left
                Y += PRectangle.Height

                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 30, 20)
                X += PRectangle.Width
                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 95, 20)
                e.Graphics.DrawString("Email μαθητή: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, HorCntr - X + e.MarginBounds.Left, 20)
                e.Graphics.DrawString(tmpDt.Rows(0)("stEmail"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, 90, 20)
                e.Graphics.DrawString("Εθνικότητα: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width - X + e.MarginBounds.Left, 20)
                e.Graphics.DrawString(tmpDt.Rows(0)("Nationality"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = e.MarginBounds.Left
                Y += PRectangle.Height

                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 30, 20)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, 95, 20)
                e.Graphics.DrawString("Αρ. Μητρώου: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, HorCntr - X + e.MarginBounds.Left, 20)
                ' Uses the AM string already read from the student row, not another column lookup.
                e.Graphics.DrawString(AM, PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                ' The second label cell here is 180 wide, enough for the longer of the two
                ' captions chosen below.
                PRectangle = New RectangleF(X, Y, 180, 20)
                'Get OMP setting
                Dim dt_OMP As DataTable
                Sql = "SELECT OMP FROM Settings"
                dt_OMP = RunSqlAccessR(Sql, -10, 0)
                Dim str As String = "ΟΜΠ/Κατεύθυνση: "
                ' The caption defaults to "ΟΜΠ/Κατεύθυνση". It switches to "Ειδικότητα" only when
                ' a Settings row exists and its OMP column is non-null and true. A missing row or
                ' a null value keeps the default.
                If dt_OMP.Rows.Count > 0 AndAlso Not IsDBNull(dt_OMP.Rows(0)("OMP")) Then
                    If dt_OMP.Rows(0)("OMP") Then
                        str = "Ειδικότητα: "
                    End If
                End If
                e.Graphics.DrawString(str, PrintFontTiny, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width - X + e.MarginBounds.Left, 20)
                ' The value is the student's own OMP column, which is separate from the Settings
                ' OMP flag that only chose the caption.
                e.Graphics.DrawString(tmpDt.Rows(0)("OMP"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = e.MarginBounds.Left
                Y += PRectangle.Height

                Dim dt_ShowAMOnTitle As DataTable
                Sql = "SELECT ShowAMOnTitle FROM Settings"
                dt_ShowAMOnTitle = RunSqlAccessR(Sql, -10, 0)
                ' Same guard as for OMP: the AM is added to the title only when the setting
                ' exists, is non-null and is true.
                If dt_ShowAMOnTitle.Rows.Count > 0 AndAlso Not IsDBNull(dt_ShowAMOnTitle.Rows(0)("ShowAMOnTitle")) Then
                    If dt_ShowAMOnTitle.Rows(0)("ShowAMOnTitle") Then
                        SF.Alignment = StringAlignment.Center
                        ' Uses fixed page coordinates rather than MarginBounds, and leaves Y
                        ' unchanged, so it overlays the header area without shifting the body. The
                        ' leading newline makes the AM the second of two centered lines, placing
                        ' it below the rectangle's vertical middle. Alignment is set to Near again
                        ' before the next text draw.
                        e.Graphics.DrawString(vbNewLine & "(A.M.: " & AM & ")", PrintFontMainTitleBold, Brushes.Black, New RectangleF(50, 60, 727, 220), SF)
                    End If
                End If

                'Draw : οικογενεια
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width, 28)
                ' Section B bar, drawn with the same 28-high gray band and 30-wide letter cell as
                ' section A.
                e.Graphics.FillRectangle(Brushes.LightGray, PRectangle.Left, PRectangle.Top, PRectangle.Width, PRectangle.Height)
                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 30, 28)
                e.Graphics.DrawString("Β.", PrintFontMainSubTitles, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, 300, 28)
                e.Graphics.DrawString("Στοιχεία Οικογένειας: ", PrintFontMainSubTitles, Brushes.Black, PRectangle, SF)
                X = e.MarginBounds.Left
                Y += PRectangle.Height

                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width, 11)
                Y += PRectangle.Height

                ' The address row is 40 high so a long address can wrap to a second line. Top
                ' alignment keeps both lines starting at the row's top instead of being centered.
                SF.LineAlignment = StringAlignment.Near
                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 30, 40)
                X += PRectangle.Width
                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 140, 40)
                e.Graphics.DrawString("Διεύθυνση διαμονής: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                ' Widens the first column for the family section: 70 * 620 / 100 = 434 with a 650
                ' width. The father/mother rows and the address all end at Left + 434.
                HorCntr = 70 * (e.MarginBounds.Width - 30) / 100
                PRectangle = New RectangleF(X, Y, HorCntr - X + e.MarginBounds.Left, 40)
                ' Address, postal code and town are joined with ", " into one value, so a DBNull
                ' part would need handling before concatenation.
                e.Graphics.DrawString(tmpDt.Rows(0)("HomeAddress") & ", " & tmpDt.Rows(0)("PostalCode") & ", " & tmpDt.Rows(0)("TownVillage"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, 55, 40)
                e.Graphics.DrawString("Τηλ.: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width - X + e.MarginBounds.Left, 40)
                e.Graphics.DrawString(tmpDt.Rows(0)("HomeLandLine"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = e.MarginBounds.Left
                Y += PRectangle.Height

                ' Restores vertical centering for the 20-high rows after the taller address row.
                SF.LineAlignment = StringAlignment.Center
                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 30, 20)
                X += PRectangle.Width
                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 135, 20)
                e.Graphics.DrawString("Επάγγελμα πατέρα: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, HorCntr - X + e.MarginBounds.Left, 20)
                e.Graphics.DrawString(tmpDt.Rows(0)("F_Profession"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, 75, 20)
                e.Graphics.DrawString("Μόρφωση: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width - X + e.MarginBounds.Left, 20)
                e.Graphics.DrawString(tmpDt.Rows(0)("F_Education"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = e.MarginBounds.Left
                Y += PRectangle.Height

                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 30, 20)
                X += PRectangle.Width
                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 125, 20)
                e.Graphics.DrawString("Καταγωγή πατέρα: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, HorCntr - X + e.MarginBounds.Left, 20)
                e.Graphics.DrawString(tmpDt.Rows(0)("F_Origin"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                ' This row has only the one label/value pair, so X returns to the margin without
                ' drawing a second column.
                X = e.MarginBounds.Left
                Y += PRectangle.Height

                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 30, 20)
                X += PRectangle.Width
                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 140, 20)
                e.Graphics.DrawString("Διεύθυνση εργασίας: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, HorCntr - X + e.MarginBounds.Left, 20)
                e.Graphics.DrawString(tmpDt.Rows(0)("F_WorkAddress"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, 70, 20)
                e.Graphics.DrawString("Τηλ. Εργ.: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width - X + e.MarginBounds.Left, 20)
                e.Graphics.DrawString(tmpDt.Rows(0)("F_WorkPhone"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = e.MarginBounds.Left
                Y += PRectangle.Height

                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 30, 20)
                X += PRectangle.Width
                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 45, 20)
                e.Graphics.DrawString("Email: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, HorCntr - X + e.MarginBounds.Left, 20)
                e.Graphics.DrawString(tmpDt.Rows(0)("F_Email"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, 70, 20)
                e.Graphics.DrawString("Κιν. Τηλ.: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                ' The mobile-number cell is 100 narrower than the remaining space, which leaves
                ' room for the "(SMS)" marker drawn after it.
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width - X + e.MarginBounds.Left - 100, 20)
                e.Graphics.DrawString(tmpDt.Rows(0)("F_MobPhone"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                ' Marks the father's mobile as the SMS number when DefaultTel is 2. The same test
                ' with 3 is used for the mother below.
                If tmpDt.Rows(0)("DefaultTel") = 2 Then
                    X = X + PRectangle.Width
                    PRectangle = New RectangleF(X, Y, e.MarginBounds.Width - X + e.MarginBounds.Left, 20)
                    e.Graphics.DrawString("(SMS)", PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                End If
                X = e.MarginBounds.Left
                Y += PRectangle.Height

                ' Adds a blank 20-high row separating the father's block from the mother's. Only Y
                ' moves.
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width - X + e.MarginBounds.Left, 20)
                Y += PRectangle.Height

                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 30, 20)
                X += PRectangle.Width
                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 140, 20)
                e.Graphics.DrawString("Επάγγελμα μητέρας: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, HorCntr - X + e.MarginBounds.Left, 20)
                e.Graphics.DrawString(tmpDt.Rows(0)("M_Profession"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, 75, 20)
                e.Graphics.DrawString("Μόρφωση: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width - X + e.MarginBounds.Left, 20)
                e.Graphics.DrawString(tmpDt.Rows(0)("M_Education"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = e.MarginBounds.Left
                Y += PRectangle.Height

                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 30, 20)
                X += PRectangle.Width
                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 130, 20)
                e.Graphics.DrawString("Καταγωγή μητέρας: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, HorCntr - X + e.MarginBounds.Left, 20)
                e.Graphics.DrawString(tmpDt.Rows(0)("M_Origin"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = e.MarginBounds.Left
                Y += PRectangle.Height

                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 30, 20)
                X += PRectangle.Width
                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 140, 20)
                e.Graphics.DrawString("Διεύθυνση εργασίας: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, HorCntr - X + e.MarginBounds.Left, 20)
                e.Graphics.DrawString(tmpDt.Rows(0)("M_WorkAddress"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, 70, 20)
                e.Graphics.DrawString("Τηλ. Εργ.: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width - X + e.MarginBounds.Left, 20)
                e.Graphics.DrawString(tmpDt.Rows(0)("M_WorkPhone"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = e.MarginBounds.Left
                Y += PRectangle.Height

                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 30, 20)
                X += PRectangle.Width
                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 45, 20)
                e.Graphics.DrawString("Email: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, HorCntr - X + e.MarginBounds.Left, 20)
                e.Graphics.DrawString(tmpDt.Rows(0)("M_Email"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, 70, 20)
                e.Graphics.DrawString("Κιν. Τηλ.: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width - X + e.MarginBounds.Left - 100, 20)
                e.Graphics.DrawString(tmpDt.Rows(0)("M_MobPhone"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                If tmpDt.Rows(0)("DefaultTel") = 3 Then
                    X = X + PRectangle.Width
                    PRectangle = New RectangleF(X, Y, e.MarginBounds.Width - X + e.MarginBounds.Left, 20)
                    e.Graphics.DrawString("(SMS)", PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                End If
                X = e.MarginBounds.Left
                Y += PRectangle.Height

                ' This row is reserved for the no-SMS notice. Y advances after it whether or not
                ' the notice is drawn, so the rows below stay in the same place either way.
                PRectangle = New RectangleF(X, Y, 30, 20)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width - X + e.MarginBounds.Left, 20)
                If tmpDt.Rows(0)("DefaultTel") = 0 Then
                    ' The notice is centered in the row, then alignment goes back to Near for the
                    ' rows that follow.
                    SF.Alignment = StringAlignment.Center
                    e.Graphics.DrawString("Δεν αποδέχομαι αποστολή SMS.", PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                    SF.Alignment = StringAlignment.Near
                End If
                Y += PRectangle.Height

                'DefaultTel, 0=no sms, 1=student, 2=father, 3=mother

                PRectangle = New RectangleF(X, Y, 30, 20)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, 220, 20)
                e.Graphics.DrawString("Αριθμός παιδιών (με το μαθητή): ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, 150, 20)
                ' The value is drawn as-is. DrawString takes a String, so the numeric column is
                ' converted implicitly.
                e.Graphics.DrawString(tmpDt.Rows(0)("NoOfChildren"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, 220, 20)
                e.Graphics.DrawString("Αριθμός παντρεμένων παιδιών: ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X = X + PRectangle.Width
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width - X + e.MarginBounds.Left, 20)
                e.Graphics.DrawString(tmpDt.Rows(0)("NoOfMarriedChildren"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                X = e.MarginBounds.Left
                Y += PRectangle.Height


                Dim dtOtherInfo As DataTable
                ' One AM can have several extra-info rows. Each row may hold a brother, a private
                ' lesson or a roommate, and the three lists below filter them separately.
                Sql = "SELECT tblRegistration_OtherInfoID, AM, BrotherName, YearOfBirth, Occupation, Lesson, Purpose, RoomMateName " & _
                        "FROM tblRegistration_OtherInfo WHERE AM=" & AM
                dtOtherInfo = RunSqlAccessR(Sql, -10, 0)
                'Select brothers and sisters
                HorCntr = (e.MarginBounds.Width - 30) / 3
                SF.Alignment = StringAlignment.Center
                PRectangle = New RectangleF(X, Y, 30, 20)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, HorCntr, 20)
                e.Graphics.DrawString("Όνομα παιδιού", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, HorCntr, 20)
                e.Graphics.DrawString("Έτος γέννησης", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, HorCntr, 20)
                e.Graphics.DrawString("Ασχολία", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                Y += PRectangle.Height

                Dim row As DataRow()
                ' Keeps rows whose BrotherName is a non-empty string. Each match prints one
                ' 20-high line with name, birth year and occupation.
                row = dtOtherInfo.Select("BrotherName<>''")
                For Each dr As DataRow In row
                    X = e.MarginBounds.Left
                    SF.Alignment = StringAlignment.Center
                    PRectangle = New RectangleF(X, Y, 30, 20)
                    X += PRectangle.Width
                    PRectangle = New RectangleF(X, Y, HorCntr, 20)
                    e.Graphics.DrawString(dr("BrotherName"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                    X += PRectangle.Width
                    PRectangle = New RectangleF(X, Y, HorCntr, 20)
                    e.Graphics.DrawString(dr("YearOfBirth"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                    X += PRectangle.Width
                    PRectangle = New RectangleF(X, Y, HorCntr, 20)
                    e.Graphics.DrawString(dr("Occupation"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                    X += PRectangle.Width
                    Y += PRectangle.Height
                Next

                ' When no brother rows match, a row of dashes fills the three columns, so the
                ' table never appears with only a header.
                If row.Length = 0 Then
                    X = e.MarginBounds.Left
                    SF.Alignment = StringAlignment.Center
                    PRectangle = New RectangleF(X, Y, 30, 20)
                    X += PRectangle.Width
                    PRectangle = New RectangleF(X, Y, HorCntr, 20)
                    e.Graphics.DrawString("-----------", PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                    X += PRectangle.Width
                    PRectangle = New RectangleF(X, Y, HorCntr, 20)
                    e.Graphics.DrawString("-----------", PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                    X += PRectangle.Width
                    PRectangle = New RectangleF(X, Y, HorCntr, 20)
                    e.Graphics.DrawString("-----------", PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                    X += PRectangle.Width
                    Y += PRectangle.Height
                End If

                SF.Alignment = StringAlignment.Near
                X = e.MarginBounds.Left
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width, 28)
                ' Section C bar. The 500-wide heading cell fits the longer caption.
                e.Graphics.FillRectangle(Brushes.LightGray, PRectangle.Left, PRectangle.Top, PRectangle.Width, PRectangle.Height)
                SF.Alignment = StringAlignment.Near
                PRectangle = New RectangleF(X, Y, 30, 28)
                e.Graphics.DrawString("Γ.", PrintFontMainSubTitles, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, 500, 28)
                e.Graphics.DrawString("Διάφορες πληροφορίες για το μαθητή: ", PrintFontMainSubTitles, Brushes.Black, PRectangle, SF)
                X = e.MarginBounds.Left
                Y += PRectangle.Height

                'Line
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width, 11)
                Y += PRectangle.Height

                X = e.MarginBounds.Left
                PRectangle = New RectangleF(X, Y, 30, 20)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, 125, 20)
                e.Graphics.DrawString("Εργάζεται και πού; ", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width - X + e.MarginBounds.Left, 20)
                ' StudentWorks is used as a Boolean. When true, the free-text StudentWorkInfo is
                ' printed. Otherwise a fixed "does not work" sentence is printed.
                If tmpDt.Rows(0)("StudentWorks") Then
                    e.Graphics.DrawString(tmpDt.Rows(0)("StudentWorkInfo"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                Else
                    e.Graphics.DrawString("Δεν εργάζεται.", PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                End If
                X = e.MarginBounds.Left
                Y += PRectangle.Height

                'ιδιαίτερα μαθήματα
                X = e.MarginBounds.Left
                PRectangle = New RectangleF(X, Y, 30, 20)
                X += PRectangle.Width
                ' The long question gets a 515-wide cell. The Yes/No answer takes the rest: 650 -
                ' 30 - 515 = 105 with a 650 width.
                PRectangle = New RectangleF(X, Y, 515, 20)
                e.Graphics.DrawString("Παρακολουθεί ιδιαίτερα μαθήματα; (εάν ναι, ποια μαθήματα και για ποιο σκοπό)", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width - X + e.MarginBounds.Left, 20)
                If tmpDt.Rows(0)("PrivateLessons") Then
                    e.Graphics.DrawString("Ναι", PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                Else
                    e.Graphics.DrawString("Όχι", PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                End If
                X = e.MarginBounds.Left
                Y += PRectangle.Height

                X = e.MarginBounds.Left
                PRectangle = New RectangleF(X, Y, 30, 20)
                X += PRectangle.Width
                row = dtOtherInfo.Select("Lesson<>''")
                ' Lesson rows are indented two 30-wide steps (60 in all). The lesson goes in a
                ' 300-wide cell and its purpose in the remaining width. X is reset at the start of
                ' each row, so the assignments just above the loop do not affect placement.
                For Each dr As DataRow In row
                    X = e.MarginBounds.Left
                    PRectangle = New RectangleF(X, Y, 30, 20)
                    X += PRectangle.Width
                    PRectangle = New RectangleF(X, Y, 30, 20)
                    X += PRectangle.Width

                    PRectangle = New RectangleF(X, Y, 300, 20)
                    e.Graphics.DrawString(dr("Lesson"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                    X += PRectangle.Width
                    PRectangle = New RectangleF(X, Y, e.MarginBounds.Width - X + e.MarginBounds.Left, 20)
                    e.Graphics.DrawString(dr("Purpose"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                    X += PRectangle.Width
                    Y += PRectangle.Height
                Next


                'Δικό του δωμάτιο 
                X = e.MarginBounds.Left
                PRectangle = New RectangleF(X, Y, 30, 20)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, 365, 20)
                e.Graphics.DrawString("Έχει δικό του δωμάτιο; (Εάν όχι, με ποιους συγκατοικεί;)", PrintFontTiny, Brushes.Black, PRectangle, SF)
                X += PRectangle.Width
                PRectangle = New RectangleF(X, Y, e.MarginBounds.Width - X + e.MarginBounds.Left, 20)
                ' HasHisOwnRoom is read as a Boolean to print Yes or No. Roommate names follow
                ' underneath only for rows that carry one.
                If tmpDt.Rows(0)("HasHisOwnRoom") Then
                    e.Graphics.DrawString("Ναι", PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                Else
                    e.Graphics.DrawString("Όχι", PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                End If
                X = e.MarginBounds.Left
                Y += PRectangle.Height
                row = dtOtherInfo.Select("RoomMateName<>''")
                ' Each roommate gets its own 20-high line, indented 60 like the lesson rows and
                ' limited to a 300-wide cell.
                For Each dr As DataRow In row
                    X = e.MarginBounds.Left
                    PRectangle = New RectangleF(X, Y, 30, 20)
                    X += PRectangle.Width
                    PRectangle = New RectangleF(X, Y, 30, 20)
                    X += PRectangle.Width

                    PRectangle = New RectangleF(X, Y, 300, 20)
                    e.Graphics.DrawString(dr("RoomMateName"), PrintFontTinyBoldItalic, Brushes.Black, PRectangle, SF)
                    X += PRectangle.Width
                    Y += PRectangle.Height
                Next

                ' Requests another PrintPage call and advances the state, so the next call draws
                ' page 2. Page 1 content is not checked against the bottom margin.
                e.HasMorePages = True
                PageNo += 1
            End If
        ElseIf PageNo = 2 Then

            'PrintPage 2
            Y = e.MarginBounds.Top
            ' PrintP2 is called for indices 0, 1 and 2 in that order, each with the same event
            ' args and the same starting Y from the top margin.
            PrintP2(0, e, Y)
            PrintP2(1, e, Y)
            PrintP2(2, e, Y)

            ' Page 2 is the last page by default. Another page is requested only when the
            ' custom-fields setting is on.
            e.HasMorePages = False

            Sql = "SELECT PrintCustomFieldsWithOldCard FROM Settings"
            dt = RunSqlAccessR(Sql, -10, 0)
            ' Requires a Settings row with a non-null, true PrintCustomFieldsWithOldCard. In that
            ' case PageNo jumps to 3 and one more page is requested.
            If dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0)("PrintCustomFieldsWithOldCard")) Then
                If dt.Rows(0)("PrintCustomFieldsWithOldCard") Then
                    'Draw custom fields
                    PageNo = 3
                    e.HasMorePages = True
                End If
            End If
        Else
            ' The page-1 local AM is gone by this call, so AM is fetched again by _StudentID.
            ' Rows(0) again assumes the student row exists.
            Sql = "SELECT AM FROM tblRegistration_Students WHERE tblRegistration_StudentsID=" & _StudentID
            Dim AM_cf As DataTable = RunSqlAccessR(Sql, -10, 0)
            'Draw custom fields
            PrintCustomFieldsPage(e, AM_cf.Rows(0)("AM"), False)
        End If

        ' Runs on every branch, releasing the fonts and the StringFormat created at the top of
        ' each call. Brushes.Black and Pens.Black are shared system objects and are left out.
        DisposeAll(PrintFont, PrintFontMainTitle, PrintFontMainTitleBold, PrintFontMainSubTitles, PrintFontTiny, PrintFontTinyBoldItalic, PrintFontBoldUnderline, PrintFontBoldUnderlineSmall, PrintFontNorm, PrintFontNormSmaller, SF)

    End Sub


End Class
