' Prints an extra page that lists a student's enabled custom fields as yes/no checkbox rows, but
' only when that student has stored answers. It first queries the answers for the given AM,
' ordered by field order. If any rows come back, it reads the student's name, ID and registration
' number and the PrintAM setting. It then draws a framed header block, a three-column table with
' one 66-high row per field, and two signature lines. The ByRef flag tells the caller whether
' anything was drawn, and the local drawing objects go to DisposeAll on both paths.
Imports System.Drawing.Printing
Imports System.Globalization

Partial Public Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

    Private Sub PrintCustomFieldsPage(e As PrintPageEventArgs, AM As String, ByRef CustomPagePrinted As Boolean)
        'υπάρχουν επιπλέον πληροφορίες;
        Dim x As Integer = e.MarginBounds.Left
        Dim y As Integer = e.MarginBounds.Top
        Dim box As RectangleF
        ' The layout grid is 48 units across the margin width; VB's / returns a Double that is
        ' rounded to Integer. For example, width 624 gives 13 exactly, but width 650 gives 13.54,
        ' which rounds to 14, so 48 units span 672 and overrun the margin by 22.
        Dim unit As Integer = e.MarginBounds.Width / 48

        ' LineLimit draws only lines that fit whole, and EllipsisCharacter marks text cut off
        ' inside a box.
        Dim s As New StringFormat(StringFormatFlags.LineLimit)
        s.Trimming = StringTrimming.EllipsisCharacter
        s.LineAlignment = StringAlignment.Center

        Dim font1b As New Font("Arial", 10, FontStyle.Bold)
        Dim font1 As New Font("Arial", 10, FontStyle.Regular)
        Dim BLACK As Brush = Brushes.Black
        Dim penB As Pen = Pens.Black

        Dim anyData As Boolean = False
        Dim strOtherInfoDetailsSQL As String

        ' Parsing with the invariant culture keeps the number written into the SQL in digits with
        ' a '.' separator on any locale; an AM that is not numeric throws here, before any query
        ' runs.
        Dim numAM As Decimal = Decimal.Parse(AM, NumberStyles.Float, CultureInfo.InvariantCulture)
        ' The inner join drops answers whose field definition is missing or disabled.
        strOtherInfoDetailsSQL = "SELECT tblRegistration_OtherInfo.CustomFieldCode, CustomFieldAns, CustomFieldLongText FROM tblRegistration_OtherInfo JOIN tblRegistration_CustomFields ON tblRegistration_OtherInfo.CustomFieldCode=tblRegistration_CustomFields.CustomFieldCode WHERE CustomFieldEnabled=1 AND AM=" & numAM.ToString(CultureInfo.InvariantCulture) & " ORDER BY CustomFieldOrder"
        Dim dtOtherInfoDetails As DataTable = RunSqlAccessR(strOtherInfoDetailsSQL)
        anyData = (dtOtherInfoDetails.Rows.Count > 0)

        ' Reset first so the caller sees False whenever no answer rows exist.
        CustomPagePrinted = False
        If anyData Then 'εφόσον υπάρχουν δεδομένα
            CustomPagePrinted = True

            Dim strStudentsSQL As String = "SELECT tblRegistration_StudentsID, AM, ID, LastName, FirstName FROM tblRegistration_Students WHERE tblRegistration_StudentsID=" & _StudentID
            Dim dtStudentDetails As DataTable = RunSqlAccessR(strStudentsSQL)
            ' Requires _StudentID to match a row; an empty result makes Rows(0) throw.
            Dim drStudentDetails As DataRow = dtStudentDetails.Rows(0)
            Dim printAM As Boolean = True

            Dim strSettingsSQL As String = "SELECT PrintRegSep, PrintAM FROM Settings" 'να τυπωθεί ο AM;
            Dim dtSettings As Object = RunSqlAccessR(strSettingsSQL)
            ' PrintAM stays True when Settings has no rows or the column is null.
            If dtSettings.Rows.Count > 0 Then
                If Not IsDBNull(dtSettings.Rows(0).Item("PrintAM")) Then
                    printAM = dtSettings.Rows(0).Item("PrintAM")
                End If
            End If

            ' A 40-high frame encloses the two 20-high detail lines drawn below.
            box = New Drawing.RectangleF(x, y, 48 * unit, 40)
            e.Graphics.DrawRectangle(penB, box.Left, box.Top, box.Width, box.Height)

            s.Alignment = StringAlignment.Near
            s.LineAlignment = StringAlignment.Center
            box = New Drawing.RectangleF(x, y, 220, 20)
            e.Graphics.DrawString("Ονοματεπώνυμο Μαθητή/τριας:", font1, BLACK, box, s)
            ' The value starts right after the fixed 220-wide label.
            x = x + box.Width
            s.Alignment = StringAlignment.Near
            s.LineAlignment = StringAlignment.Center
            box = New Drawing.RectangleF(x, y, e.MarginBounds.Width - 220, 20)
            e.Graphics.DrawString(drStudentDetails.Item("LastName") & " " & drStudentDetails.Item("FirstName"), font1b, BLACK, box, s)
            x = e.MarginBounds.Left
            y = y + box.Height

            s.Alignment = StringAlignment.Near
            s.LineAlignment = StringAlignment.Center
            box = New Drawing.RectangleF(x, y, 120, 20)
            e.Graphics.DrawString("Αρ. Ταυτότητας:", font1, BLACK, box, s)
            x = x + box.Width
            s.Alignment = StringAlignment.Near
            s.LineAlignment = StringAlignment.Center
            ' The ID and registration-number pairs each take half the margin width; with width
            ' 624, the ID value box is 312 - 120 = 192 wide.
            box = New Drawing.RectangleF(x, y, e.MarginBounds.Width / 2 - 120, 20)
            e.Graphics.DrawString(drStudentDetails.Item("ID"), font1b, BLACK, box, s)

            x = x + box.Width
            s.Alignment = StringAlignment.Near
            s.LineAlignment = StringAlignment.Center
            box = New Drawing.RectangleF(x, y, 100, 20)
            e.Graphics.DrawString("Αρ. Μητρώου:", font1, BLACK, box, s)
            x = x + box.Width
            s.Alignment = StringAlignment.Near
            s.LineAlignment = StringAlignment.Center
            box = New Drawing.RectangleF(x, y, e.MarginBounds.Width / 2 - 100, 20)
            ' When printAM is False, the label still prints but its value is blank.
            e.Graphics.DrawString(If(printAM, drStudentDetails.Item("AM"), ""), font1b, BLACK, box, s)

            y = y + box.Height

            ' The second advance leaves an empty 20-high gap before the table.
            y = y + box.Height
            x = e.MarginBounds.Left
            ' The columns take 36 + 6 + 6 = 48 units; with unit 13 that is 468, 78 and 78.
            Dim WidthDifference As Integer = 36 * unit
            Dim WidthAns As Integer = 6 * unit
            Dim WidthAns2 As Integer = 6 * unit

            'header
            box = New Drawing.RectangleF(x, y, 48 * unit, 44)
            e.Graphics.FillRectangle(Brushes.LightGray, box.Left, box.Top, box.Width, box.Height)
            e.Graphics.DrawRectangle(Pens.Black, box.Left, box.Top, box.Width, box.Height)
            s.Alignment = StringAlignment.Near
            s.LineAlignment = StringAlignment.Center
            box = New Drawing.RectangleF(x, y, WidthDifference, 44)
            e.Graphics.DrawString("ΣΤ. Άλλες Πληροφορίες (Σημειώστε ν όπου ισχύει):", font1b, Brushes.Black, box, s)
            e.Graphics.DrawRectangle(Pens.Black, box.Left, box.Top, box.Width, box.Height)
            x = x + box.Width
            s.Alignment = StringAlignment.Center
            box = New Drawing.RectangleF(x, y, WidthAns, 44)
            e.Graphics.DrawString("ΝΑΙ", font1b, Brushes.Black, box, s)
            e.Graphics.DrawRectangle(Pens.Black, box.Left, box.Top, box.Width, box.Height)
            x = x + box.Width
            box = New Drawing.RectangleF(x, y, WidthAns2, 44)
            e.Graphics.DrawString("ΟΧΙ", font1b, Brushes.Black, box, s)
            e.Graphics.DrawRectangle(Pens.Black, box.Left, box.Top, box.Width, box.Height)

            ' Each row advances y by the height of the last box drawn: 44 after the header, then
            ' 66 after each row.
            For Each drOtherInfoDetails As DataRow In dtOtherInfoDetails.Rows
                x = e.MarginBounds.Left
                y = y + box.Height
                ' Cell borders are drawn first, then x is reset and the text is drawn over the
                ' same rectangles.
                box = New Drawing.RectangleF(x, y, WidthDifference, 66)
                e.Graphics.DrawRectangle(Pens.Black, box.Left, box.Top, box.Width, box.Height)
                x = x + box.Width
                box = New Drawing.RectangleF(x, y, WidthAns, 66)
                e.Graphics.DrawRectangle(Pens.Black, box.Left, box.Top, box.Width, box.Height)
                x = x + box.Width
                box = New Drawing.RectangleF(x, y, WidthAns2, 66)
                e.Graphics.DrawRectangle(Pens.Black, box.Left, box.Top, box.Width, box.Height)
                x = e.MarginBounds.Left
                s.Alignment = StringAlignment.Near
                s.LineAlignment = StringAlignment.Center
                box = New Drawing.RectangleF(x, y, WidthDifference, 66)
                e.Graphics.DrawString(drOtherInfoDetails.Item("CustomFieldLongText"), font1, Brushes.Black, box, s)
                x = x + box.Width
                s.Alignment = StringAlignment.Center
                box = New Drawing.RectangleF(x, y, WidthAns, 66)
                ' A true CustomFieldAns ticks the ΝΑΙ column and the next line ticks ΟΧΙ
                ' otherwise, so exactly one box per row is ticked; the value is converted to
                ' Boolean, so it must not be null.
                e.Graphics.DrawString(If(drOtherInfoDetails.Item("CustomFieldAns"), "☑", "□"), font1, Brushes.Black, box, s)
                x = x + box.Width
                box = New Drawing.RectangleF(x, y, WidthAns2, 66)
                e.Graphics.DrawString(If(Not drOtherInfoDetails.Item("CustomFieldAns"), "☑", "□"), font1, Brushes.Black, box, s)

            Next

            x = e.MarginBounds.Left
            ' Two advances of the last row's 66 height leave a blank band before the signatures.
            y = y + box.Height
            y = y + box.Height
            s.Alignment = StringAlignment.Center
            s.LineAlignment = StringAlignment.Center
            box = New Drawing.RectangleF(x, y, 16 * unit, 22)
            e.Graphics.DrawString("Υπογραφή Πατέρα/Κηδεμόνα", font1, Brushes.Black, box, s)

            ' The middle 16-unit box stays empty as a spacer between the two signature labels.
            x = x + box.Width
            box = New Drawing.RectangleF(x, y, 16 * unit, 22)

            x = x + box.Width
            box = New Drawing.RectangleF(x, y, 16 * unit, 22)
            e.Graphics.DrawString("Υπογραφή Μητέρας/Κηδεμόνα", font1, Brushes.Black, box, s)

            x = e.MarginBounds.Left
            y = y + box.Height
            y = y + box.Height
            s.Alignment = StringAlignment.Center
            ' Far alignment puts each underline at the bottom of its 44-high box, leaving room to
            ' sign above it.
            s.LineAlignment = StringAlignment.Far
            box = New Drawing.RectangleF(x, y, 16 * unit, 44)
            e.Graphics.DrawString("_____________________________", font1, Brushes.Black, box, s)

            x = x + box.Width
            box = New Drawing.RectangleF(x, y, 16 * unit, 44)

            x = x + box.Width
            box = New Drawing.RectangleF(x, y, 16 * unit, 44)
            e.Graphics.DrawString("_____________________________", font1, Brushes.Black, box, s)

        End If

        ' Only the objects created here are passed; Brushes.Black and Pens.Black are shared system
        ' objects.
        DisposeAll(s, font1b, font1)

    End Sub

End Class
