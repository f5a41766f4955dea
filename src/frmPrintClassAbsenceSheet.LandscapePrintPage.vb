' Draws one landscape page of a class absence sheet for the date in DateTimePicker1: a heading, a
' grid with one row per student and one cell per period 1 to 8, a side panel describing each
' period's lessons, a totals row, a signature row and a legend of remark markers. Data flows from
' the form's tables Students_, StudentChoices_, Absence_ and TaughtMaterial_, plus two
' RunSqlAccessR queries, into the working table dt4. dt4 is rewritten and then collapsed to one
' row per lesson and period before the side panels read it. The class drawn is CurSel(LastRec1);
' the handler advances LastRec1 and sets HasMorePages while classes remain, so the print engine
' calls it once per listed class. Every position comes from two running coordinates, LeftMargin
' and TopMargin, and one shared StringFormat, so each drawing step depends on the cursor and
' alignment that the previous steps left.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Globalization
Partial Public Class frmPrintClassAbsenceSheet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' PrintPage handler for one page. The class it draws is picked by LastRec1, and each call adds
    ''' one to LastRec1 near the end. LastRec1 is never reset here, so it must already be zero when
    ''' a job starts, or the first lookup into the class list lands past its end.
    ''' </summary>
    Public Sub PrintDocument2Landscape_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' LeftMargin and TopMargin act as a drawing cursor. X goes back to the left margin at the
        ' start of each row. Y only grows, except inside the side panels, which save the cursor
        ' and restore it afterwards.
        Dim LeftMargin As Single = e.MarginBounds.Left
        Dim RegularFontSize As Integer = 12
        Dim RegularFontName As String = "Arial"
        ' Despite its name, RegularFontStyleNormal is bold, so every "normal" font below,
        ' including the 8pt and 6pt ones, is drawn bold.
        Dim RegularFontStyleNormal As FontStyle = FontStyle.Bold
        Dim RegularFontStyleSpecial As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim RegularFontNormal As Font = New Font(RegularFontName, RegularFontSize, RegularFontStyleNormal)
        Dim RegularFontSpecial As Font = New Font(RegularFontName, RegularFontSize, RegularFontStyleSpecial)
        ' RegularFontSmall (8pt) is used for almost every cell. It is replaced by a 6pt font
        ' inside a crowded side panel and then recreated at 8pt, so the variable can point at
        ' different Font objects over the page.
        Dim RegularFontSmall As Font = New Font(RegularFontName, 8, RegularFontStyleNormal)
        ' The 6pt font is used only for the roman-numeral remark markers, which are squeezed into
        ' narrow slices of a period cell.
        Dim RegularFontExtraSmall As Font = New Font(RegularFontName, 6, RegularFontStyleNormal)
        Dim RegularFontBrush As Brush = Brushes.Black
        Dim TopMargin As Single = e.MarginBounds.Top
        Dim TextBoxRectangle As RectangleF
        Dim TextHeight As Single = 0.0F
        ' sf1 is one StringFormat shared by every DrawString, and its Alignment is changed before
        ' most cells. LineLimit shows only whole lines that fit the rectangle, and
        ' EllipsisCharacter marks text that was cut off.
        Dim sf1 As New StringFormat(StringFormatFlags.LineLimit)
        sf1.LineAlignment = StringAlignment.Center
        sf1.Alignment = StringAlignment.Center
        sf1.Trimming = StringTrimming.EllipsisCharacter
        ' Dotted pen (1 unit on, 2 off) for inner subdivisions of a cell. Outer cell borders use
        ' the solid Pens.Black.
        Dim p As Pen = New Pen(Color.Black)
        p.DashPattern = New Single() {1.0F, 2.0F}
        ' --- Body of procedure.
        Dim BoolArray(4) As Boolean
        ' Only the first settings row is read below. The rows are copied into dtSettings so that
        ' an empty result can be detected by Rows.Count before indexing row 0.
        Dim SettingsQuery = From Settings In Settings_
                 Select _
            SchoolName = Settings("SchoolName"),
            SchoolYear = Settings("SchoolYear")
        Dim dtSettings As DataTable = New DataTable
        dtSettings.Columns.Add("SchoolName", System.Type.GetType("System.String"))
        dtSettings.Columns.Add("SchoolYear", System.Type.GetType("System.String"))
        For Each SettingsRow In SettingsQuery
            Dim MyRow As DataRow = dtSettings.NewRow
            MyRow("SchoolName") = SettingsRow.SchoolName
            MyRow("SchoolYear") = SettingsRow.SchoolYear
            dtSettings.Rows.Add(MyRow)
        Next
        ' Without a settings row nothing is drawn. The fonts, format and pen are released, and the
        ' handler returns with HasMorePages still False, so the print job ends after this blank
        ' page.
        If dtSettings.Rows.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." + vbCrLf + "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", vbInformation, "Όνομα Σχολείου και Σχολική χρονιά")
            DisposeAll(RegularFontNormal, RegularFontSpecial, RegularFontSmall, RegularFontExtraSmall, sf1, p)
            Exit Sub
        End If
        ' The school name (left, 400 wide), the title (centered across the full margin width) and
        ' the school year (right-aligned) all share the same 22-high strip at the top margin. Only
        ' after the third one does TopMargin move down.
        sf1.Alignment = StringAlignment.Near
        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 400, 22)
        e.Graphics.DrawString(dtSettings.Rows(0).Item("SchoolName"), RegularFontSmall, Brushes.Black, TextBoxRectangle, sf1)
        sf1.Alignment = StringAlignment.Center
        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 22)
        e.Graphics.DrawString("ΑΠΟΥΣΙΟΛΟΓΙΟ ΤΜΗΜΑΤΟΣ", RegularFontNormal, Brushes.Black, TextBoxRectangle, sf1)
        sf1.Alignment = StringAlignment.Far
        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 22)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & dtSettings.Rows(0).Item("SchoolYear"), RegularFontSmall, Brushes.Black, TextBoxRectangle, sf1)
        TopMargin += TextBoxRectangle.Height
        ' CurClass starts as the combo box text, but only to filter ClassQuery. It is overwritten
        ' from the class list further down, and every later query uses that value.
        Dim CurClass As String
        CurClass = cbClass.Text
        ' The Greek culture is used only for its day names, so the day label is Greek whatever the
        ' machine's culture is.
        Dim GreekCulture As CultureInfo = New CultureInfo("el-Gr", True)
        Dim curSelectedDate As String = DateTimePicker1.Value.ToShortDateString
        ' ToShortDateString follows the current culture. ParsedDate is the picker's date without
        ' its time of day.
        Dim ParsedDate As DateTime = DateTimePicker1.Value.Date
        ' Weekday parses the short-date string back with the current culture. It returns 1 for
        ' Sunday through 7 for Saturday, while DayNames is zero-based starting at Sunday. Example:
        ' a Monday gives 2, so DayNames(1) is used. The resulting text also goes into the
        ' TimeTable Day filter and into GetSubject.
        Dim DayNumber As Integer = Weekday(curSelectedDate)
        Dim today As String = GreekCulture.DateTimeFormat.DayNames(DayNumber - 1)
        ' The inner join keeps the chosen class only if at least one of its students has a
        ' StudentChoices row. Otherwise CurSel is empty, and the lookup CurSel(LastRec1) has no
        ' entry to return.
        Dim ClassQuery = From Students In Students_
                  Join StudentChoices In StudentChoices_
                      On Students("StudentID") Equals _
                      StudentChoices("StudentID")
                  Where Students("Class") = CurClass
                  Order By Students("Class")
                  Select Students("Class")
        Dim CurSel As List(Of Object) = ClassQuery.Distinct.ToList

        ' Print-all mode lists every class that has a student with an AM no longer than AM_Length
        ' and at least one choice. Distinct keeps the first occurrence of each class in the sorted
        ' sequence, so page order follows class order.
        If cbPrintAll.Checked Then
            Dim AllClassesQuery = From Students In Students_
                  Join StudentChoices In StudentChoices_
                      On Students("StudentID") Equals _
                      StudentChoices("StudentID")
                      Where Students("AM").ToString.Length <= AM_Length
                      Order By Students("Class")
                      Select Students("Class")
            CurSel = AllClassesQuery.Distinct.ToList
        End If
        ' This is the class actually printed on this page. In single-class mode CurSel has one
        ' entry, so LastRec1 has to be 0 here.
        CurClass = CurSel(LastRec1)
        'Vertical Size
        LeftMargin = e.MarginBounds.Left
        sf1.Alignment = StringAlignment.Center
        ' The date cell is 44 high, covering two 22-high header strips. The label goes in the top
        ' strip and the date value is drawn in the bottom one a little further on.
        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 120, 44)
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 120, 22)
        e.Graphics.DrawString("ΗΜΕΡΟΜΗΝΙΑ", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
        sf1.LineAlignment = StringAlignment.Center
        LeftMargin += TextBoxRectangle.Width
        ' The class cell is also 44 high. That is why the second header strip later skips its 180
        ' units instead of drawing over it.
        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 180, 44)
        e.Graphics.DrawString("ΤΜΗΜΑ: " & CurClass, RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
        LeftMargin += TextBoxRectangle.Width
        sf1.Alignment = StringAlignment.Near
        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 320, 22)
        e.Graphics.DrawString("ΗΜΕΡΑ: " & today, RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
        sf1.LineAlignment = StringAlignment.Center
        LeftMargin += TextBoxRectangle.Width
        sf1.Alignment = StringAlignment.Center
        ' The Δ and Α headers are 66 high (three strips) and sit above the two 40-wide blank
        ' columns that follow the eight period cells in every student row. Grid width:
        ' 60+60+180+8×40+40+40 = 700.
        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 40, 22 * 3)
        e.Graphics.DrawString("Δ", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
        LeftMargin += TextBoxRectangle.Width
        sf1.Alignment = StringAlignment.Center
        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 40, 22 * 3)
        e.Graphics.DrawString("Α", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
        LeftMargin += TextBoxRectangle.Width

        sf1.Alignment = StringAlignment.Center
        ' From here the headers belong to the side panel to the right of the 700-wide grid:
        ' subject 103, taught material 120, period 18 and teacher 120. Each block of student rows
        ' below lines up under these widths.
        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 103, 22 * 3)
        e.Graphics.DrawString("ΜΑΘΗΜΑ", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
        LeftMargin += TextBoxRectangle.Width
        sf1.Alignment = StringAlignment.Center
        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 120, 22 * 3)
        e.Graphics.DrawString("ΔΙΔΑΧΘΕΙΣΑ ΥΛΗ", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
        LeftMargin += TextBoxRectangle.Width
        sf1.Alignment = StringAlignment.Center
        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 18, 22 * 3)
        e.Graphics.DrawString("ΠΕΡ", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
        LeftMargin += TextBoxRectangle.Width
        sf1.Alignment = StringAlignment.Center
        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 120, 22 * 3)
        e.Graphics.DrawString("ΟΝΟΜΑΤΕΠΩΝΥΜΟ ΚΑΘΗΓΗΤΗ/ΤΡΙΑΣ ΥΠΟΓΡΑΦΗ", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
        ' Second header strip. The selected date goes under the date label, and a "ΠΕΡΙΟΔΟΙ" band
        ' spans the 320 units above the eight period columns.
        LeftMargin = e.MarginBounds.Left
        TopMargin += 22
        sf1.Alignment = StringAlignment.Center
        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 120, 22)
        e.Graphics.DrawString(curSelectedDate, RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
        sf1.LineAlignment = StringAlignment.Center
        LeftMargin += TextBoxRectangle.Width
        ' This step jumps over the 180-wide class cell, which already reaches down into this
        ' strip.
        LeftMargin += 180
        sf1.Alignment = StringAlignment.Center
        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 320, 22)
        e.Graphics.DrawString("ΠΕΡΙΟΔΟΙ", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
        ' Third header strip with the per-student column titles and the period numbers 1 to 8,
        ' each 40 wide. The integer i is converted to text by DrawString's String parameter.
        LeftMargin = e.MarginBounds.Left
        TopMargin += 22
        sf1.Alignment = StringAlignment.Center
        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 60, 22)
        e.Graphics.DrawString("Α/Α", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
        LeftMargin += TextBoxRectangle.Width
        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 60, 22)
        e.Graphics.DrawString("ΜΗΤΡΩΟ", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
        LeftMargin += TextBoxRectangle.Width
        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 180, 22)
        e.Graphics.DrawString("ΟΝΟΜΑΤΕΠΩΝΥΜΟ", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
        LeftMargin += TextBoxRectangle.Width
        For i As Integer = 1 To 8
            TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 40, 22)
            e.Graphics.DrawString(i, RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
            e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
            LeftMargin += TextBoxRectangle.Width
        Next
        TopMargin += TextBoxRectangle.Height
        LeftMargin = e.MarginBounds.Left
        ' A 2-high rectangle across the full margin width acts as a thick rule between the headers
        ' and the student rows.
        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 2)
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
        TopMargin += TextBoxRectangle.Height
        'End Vertical Size
        Dim ChoicesQuery = From StudentCoices In StudentChoices_
                 Join Students In Students_
                      On StudentCoices("StudentID") Equals _
                 Students("StudentID")
                 Where Students("Class") = CurClass
                 Select StudentCoices("Choice")
        Dim Choices As List(Of Object) = ChoicesQuery.Distinct.ToList
        ' ClassAMs holds the AM values of the class. IsolatedIDs collects students whose AM is
        ' longer than AM_Length and whose last AM_Length characters equal one of those AMs; these
        ' linked records are treated as part of the class from here on. Contains compares with
        ' Object.Equals, so a match needs the same type as well as the same value.
        Dim ClassAMs As List(Of Object) = (From Student In Students_
                                           Where Student("Class") = CurClass
                                           Select Student("AM")).ToList
        Dim IsolatedIDs As List(Of Object) = (From Student In Students_
                                              Where Student("AM").ToString.Length > AM_Length AndAlso
                                                    ClassAMs.Contains(Strings.Right(Student("AM").ToString, AM_Length))
                                              Select Student("StudentID")).ToList
        ' Distinct classes of the linked records. They are used to widen RelatedSections, and the
        ' grouping step below also uses them to decide which rows survive.
        Dim IsolatedClasses As List(Of Object) = (From Student In Students_
                                                  Where IsolatedIDs.Contains(Student("StudentID"))
                                                  Select Student("Class") Distinct).ToList
        ' These are the TmSynd values chosen by this class's students plus the classes of their
        ' linked records. AM_Kanenas absences are kept for these and for the class itself.
        Dim RelatedSections As List(Of Object) = Choices.Union(IsolatedClasses).ToList
        ' StudentID of the record whose AM equals AM_Kanenas. Indexing the first element requires
        ' such a student to exist in Students_.
        Dim KanenasQuery = From Students In Students_
                 Where Students("AM") = AM_Kanenas
                 Select Students("StudentID")
        Dim KanenasID As Object = KanenasQuery(0)
        ' The "/" in the custom format is the current culture's date separator. Stored Dte and
        ' AbDate strings match only if they were written with the same separator and in
        ' year/month/day order.
        Dim TaughtRows() As DataRow = TaughtMaterial_.Select("Dte = '" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "'")
        Dim dt8 As New DataTable
        dt8.Columns.Add("ID", System.Type.GetType("System.Int32"))
        dt8.Columns.Add("Dte", System.Type.GetType("System.DateTime"))
        dt8.Columns.Add("Period", System.Type.GetType("System.Int32"))
        dt8.Columns.Add("Content", System.Type.GetType("System.String"))
        dt8.Columns.Add("Teacher", System.Type.GetType("System.String"))
        dt8.Columns.Add("Subject", System.Type.GetType("System.String"))
        dt8.Columns.Add("TmSynd", System.Type.GetType("System.String"))
        ' Keeps the day's taught-material rows whose TmSynd is one of the related sections or the
        ' class itself. Or evaluates both sides, so the second comparison runs even when the first
        ' already matched.
        For Each sqlResultTaughtMaterial_ As DataRow In TaughtRows
            If RelatedSections.Contains(sqlResultTaughtMaterial_("TmSynd")) Or _
            sqlResultTaughtMaterial_("TmSynd") = CurClass Then
                Dim NewRow_ As DataRow = dt8.NewRow
                NewRow_("ID") = sqlResultTaughtMaterial_("ID")
                NewRow_("Dte") = sqlResultTaughtMaterial_("Dte")
                NewRow_("Period") = sqlResultTaughtMaterial_("Period")
                NewRow_("Content") = sqlResultTaughtMaterial_("Content")
                NewRow_("Teacher") = sqlResultTaughtMaterial_("Teacher")
                NewRow_("Subject") = sqlResultTaughtMaterial_("Subject")
                NewRow_("TmSynd") = sqlResultTaughtMaterial_("TmSynd")
                dt8.Rows.Add(NewRow_)
            End If
        Next
        ' Absences on the selected date for class students, for linked records, and for the
        ' AM_Kanenas record, but only when its TmSynd is a related section or the class itself.
        ' The query is deferred, so it runs again each time it is enumerated, including in the
        ' totals row near the end.
        Dim AbsenceQuery = From Absence In Absence_
                  Join Students In Students_
                      On Absence("StudentID") Equals _
                      Students("StudentID")
                  Where (Students("Class") = CurClass OrElse
                         IsolatedIDs.Contains(Absence("StudentID")) OrElse
                         (Absence("StudentID") = KanenasID AndAlso (RelatedSections.Contains(Absence("TmSynd")) OrElse Absence("TmSynd") = CurClass))) AndAlso
                        Absence("AbDate") = DateTimePicker1.Value.ToString("yyyy/MM/dd")
                  Order By Students("LastName")
                  Select _
                      StudentID = Absence("StudentID"),
                      TmSynd = Absence("TmSynd"),
                      Subject = Absence("Subject"),
                      AM = Students("AM"),
                      LastName = Students("LastName"),
                      FirstName = Students("FirstName"),
                      [Class] = Students("Class"),
                      AbDate = Absence("AbDate"),
                      Period = Absence("Period"),
                      Teacher = Absence("Teacher"),
                      Delay = Absence("Delay"),
                      ExcusePermit = Absence("ExcusePermit"),
                      Uniform = Absence("Uniform"),
                      Disturb = Absence("Disturb"),
                      GoneToActivity = Absence("GoneToActivity")
        ' dt4 materialises the query into an editable table. The later steps rewrite Subject and
        ' TmSynd in place and delete or relabel rows, which the anonymous query results cannot
        ' support.
        Dim dt4 As New DataTable
        dt4.Columns.Add("StudentID", System.Type.GetType("System.Int32"))
        dt4.Columns.Add("TmSynd", System.Type.GetType("System.String"))
        dt4.Columns.Add("Subject", System.Type.GetType("System.String"))
        dt4.Columns.Add("AM", System.Type.GetType("System.String"))
        dt4.Columns.Add("LastName", System.Type.GetType("System.String"))
        dt4.Columns.Add("FirstName", System.Type.GetType("System.String"))
        dt4.Columns.Add("Class", System.Type.GetType("System.String"))
        dt4.Columns.Add("AbDate", System.Type.GetType("System.String"))
        dt4.Columns.Add("Period", System.Type.GetType("System.String"))
        dt4.Columns.Add("Teacher", System.Type.GetType("System.String"))
        dt4.Columns.Add("Delay", System.Type.GetType("System.String"))
        dt4.Columns.Add("ExcusePermit", System.Type.GetType("System.Boolean"))
        dt4.Columns.Add("Uniform", System.Type.GetType("System.Boolean"))
        dt4.Columns.Add("Disturb", System.Type.GetType("System.Boolean"))
        dt4.Columns.Add("GoneToActivity", System.Type.GetType("System.Boolean"))
        For Each sqlResultAbsence_ In AbsenceQuery
            Dim NewRow_ As DataRow = dt4.NewRow
            NewRow_("StudentID") = sqlResultAbsence_.StudentID
            NewRow_("TmSynd") = sqlResultAbsence_.TmSynd
            NewRow_("Subject") = sqlResultAbsence_.Subject
            NewRow_("AM") = sqlResultAbsence_.AM
            NewRow_("LastName") = sqlResultAbsence_.LastName
            NewRow_("FirstName") = sqlResultAbsence_.FirstName
            NewRow_("Class") = sqlResultAbsence_.Class
            NewRow_("AbDate") = sqlResultAbsence_.AbDate
            NewRow_("Period") = sqlResultAbsence_.Period
            NewRow_("Teacher") = sqlResultAbsence_.Teacher
            NewRow_("Delay") = sqlResultAbsence_.Delay
            NewRow_("ExcusePermit") = sqlResultAbsence_.ExcusePermit
            NewRow_("Uniform") = sqlResultAbsence_.Uniform
            NewRow_("Disturb") = sqlResultAbsence_.Disturb
            NewRow_("GoneToActivity") = sqlResultAbsence_.GoneToActivity
            dt4.Rows.Add(NewRow_)
        Next
        ' Selects rows in Absence_Delay for the same date with Suspended=1. dt5 is read here to
        ' mark dt4 rows and again for each student cell to decide on marker "v".
        Dim sql As String = "SELECT * FROM Absence_Delay WHERE AbDate='" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "' AND Suspended=1"
        Dim dt5 As DataTable = RunSqlAccessR(sql, -10, 0)
        ' The Suspended column is added after loading, so every existing row starts with DBNull.
        ' The loop then sets it to True or False depending on whether dt5 has the same StudentID
        ' and Period.
        dt4.Columns.Add("Suspended", System.Type.GetType("System.Boolean"))
        For Each sqlResultAbsence_ As DataRow In dt4.Rows
            Dim MyDataRowArray() As DataRow = dt5.Select("StudentID =" & _
                                                         sqlResultAbsence_("StudentID") & _
                                                         " AND Period=" & sqlResultAbsence_("Period"))
            If MyDataRowArray.Count > 0 Then
                sqlResultAbsence_("Suspended") = True
            Else
                sqlResultAbsence_("Suspended") = False
            End If
        Next
        Dim sql6 As String
        sql6 = "SELECT SchoolType FROM Settings"
        Dim dataTeacher As DataTable
        dataTeacher = RunSqlAccessR(sql6, -10, 0)
        ' This branch runs only when the first Settings row has SchoolType 2. It rewrites absences
        ' recorded under the seven activity subject names in SubjectFilter, so they can group with
        ' the lesson actually scheduled at that time.
        If dataTeacher.Rows(0)("SchoolType") = 2 Then
            Dim SubjectFilter As String = "Subject='Αναπλήρωση' OR " & _
                                        "Subject='Εκδήλωση' OR " & _
                                        "Subject='Εκδρομή' OR " & _
                                        "Subject='Εκκλησιασμός' OR " & _
                                        "Subject='Επιτήρηση' OR " & _
                                        "Subject='Υπευθυνότητα Τμήματος' OR " & _
                                        "Subject='Άλλη Δραστηριότητα'"
            Dim MyDataRowArray() As DataRow = dt4.Select(SubjectFilter)
            If MyDataRowArray.Count > 0 Then
                Dim dtSpecial As DataTable = MyDataRowArray.CopyToDataTable
                ' RowCount and Distinct_DataTable come from the same distinct-Period projection,
                ' so d9 always stays within Distinct_DataTable's rows.
                Dim RowCount As Integer = dtSpecial.DefaultView.ToTable(True, "Period").Rows.Count
                Dim Distinct_DataTable As DataTable = Nothing
                Distinct_DataTable = dtSpecial.DefaultView.ToTable(True, "Period")
                For d9 As Integer = 0 To RowCount - 1
                    Dim MyDataRowArray1() As DataRow = dt4.Select("(" & SubjectFilter & ") AND Period='" & Distinct_DataTable(d9)("Period") & "'")
                    For Each sqlResultAbsence_ As DataRow In MyDataRowArray1
                        ' Rows with StudentID 1 are left unchanged. All other matching rows look
                        ' up the TimeTable lesson for this period and day in any of the student's
                        ' choices or in the student's class. The class name has its quotes doubled
                        ' so it can sit inside the SQL literal.
                        If sqlResultAbsence_("StudentID") <> 1 Then
                            sql6 = "Select [Subject], TmSynd FROM [TimeTable] WHERE Subject<>'' AND Period=" & Distinct_DataTable(d9)("Period") & " AND Day='" & today & "' " & _
                    "AND (TmSynd IN (" & _
                        "SELECT DISTINCT([Choice]) " & _
                        "FROM [StudentChoices] " & _
                        "WHERE StudentID =" & sqlResultAbsence_("StudentID") & ") OR TmSynd='" & Replace(sqlResultAbsence_("Class").ToString, "'", "''") & "')"
                            Dim dtTimeTable As DataTable = RunSqlAccessR(sql6, -10, 0)

                            ' Only the first timetable row is used. Its subject is appended in
                            ' parentheses; the two long activity names are shortened first, giving
                            ' e.g. "Υπ. Τμήμ. (Subject)". TmSynd is replaced by the timetable's
                            ' TmSynd, which moves the row into that lesson's group. With no
                            ' timetable match, both fields are blanked and the row joins the group
                            ' with an empty TmSynd.
                            If dtTimeTable.Rows.Count > 0 Then
                                If sqlResultAbsence_("Subject") = "Υπευθυνότητα Τμήματος" Then
                                    sqlResultAbsence_("Subject") = "Υπ. Τμήμ. (" & dtTimeTable.Rows(0).Item("Subject") & ")"
                                ElseIf sqlResultAbsence_("Subject") = "Άλλη Δραστηριότητα" Then
                                    sqlResultAbsence_("Subject") = "Άλλ. Δρασ. (" & dtTimeTable.Rows(0).Item("Subject") & ")"
                                Else
                                    sqlResultAbsence_("Subject") += " (" & dtTimeTable.Rows(0).Item("Subject") & ")"
                                End If
                                sqlResultAbsence_("TmSynd") = dtTimeTable.Rows(0).Item("TmSynd")
                            Else
                                sqlResultAbsence_("Subject") = ""
                                sqlResultAbsence_("TmSynd") = ""
                            End If
                        End If
                    Next
                Next
            End If
        End If

        DecideOrario()
        ' index1 collects dt4 rows to delete and index2 collects rows to relabel as a single
        ' placeholder. Both arrays grow by one slot per row through ReDim Preserve, with Counter1
        ' and Counter2 as their lengths. Rows are only collected here, so the Select results stay
        ' valid while the loop runs.
        Dim index1() As DataRow = Nothing
        Dim Counter1 As Integer = 0
        Dim index2() As DataRow = Nothing
        Dim Counter2 As Integer = 0

        ' Each distinct (TmSynd, Period) pair stands for one lesson in one period. After this
        ' step, the number of distinct TmSynd per period in dt4 is the number of lesson bands the
        ' side panels draw.
        Dim SectionPeriods = From sqlResultAbsence_ In dt4
                  Select TmSynd = sqlResultAbsence_("TmSynd"), Period = sqlResultAbsence_("Period")
                  Distinct
        For Each kvp In SectionPeriods
            Dim ClassesInGroup = From sqlResultAbsence_ In dt4
                  Where sqlResultAbsence_("Period") = kvp.Period And sqlResultAbsence_("TmSynd") = kvp.TmSynd
                  Select sqlResultAbsence_("Class")
                  Distinct
            If ClassesInGroup.Count > 0 Then
                Dim NewRow As Boolean = False
                ' NewRow becomes True when any class in this lesson group is one of the linked
                ' records' classes.
                For Each Section In IsolatedClasses
                    If ClassesInGroup.Contains(Section) Then
                        NewRow = True
                        Exit For
                    End If
                Next
                ' No linked-record class in the group: the first row is kept as the group's single
                ' placeholder and every other row is deleted. Example: three absences in period 2
                ' with TmSynd X leave one row, which is later relabelled to StudentID 1.
                If Not NewRow Then
                    Dim index As Integer 'Χαράζει γραμμή σε όλες τις τάξεις που δεν είναι απομονωμένες και στην πρώτη τάξη που είναι απομονωμένη
                    Dim MyDataRowArray3() As DataRow = dt4.Select("Period = " & kvp.Period & " And TmSynd = '" & kvp.TmSynd & "' ")
                    If MyDataRowArray3.Length > 0 Then
                        For index = 1 To MyDataRowArray3.Count - 1
                            ReDim Preserve index1(Counter1)
                            index1(Counter1) = MyDataRowArray3(index)
                            Counter1 += 1
                        Next
                        ReDim Preserve index2(Counter2)
                        index2(Counter2) = MyDataRowArray3(0)
                        Counter2 += 1
                    End If
                Else
                    Dim index As Integer 'Δεν χαράζει γραμμή σε τάξεις που δεν είναι απομονωμένες
                    ' With a linked-record class in the group, only rows from other classes are
                    ' deleted. Nothing goes to index2, so the linked records' own rows stay
                    ' unchanged and the group keeps at least one row.
                    Dim MyDataRowArray3() As DataRow = dt4.Select("Period = " & kvp.Period & " And TmSynd = '" & kvp.TmSynd & "' ")
                    If MyDataRowArray3.Length > 0 Then
                        For index = 0 To MyDataRowArray3.Count - 1
                            If Not IsolatedClasses.Contains(MyDataRowArray3(index)("Class")) Then
                                ReDim Preserve index1(Counter1)
                                index1(Counter1) = MyDataRowArray3(index)
                                Counter1 += 1
                            End If
                        Next
                    End If
                End If
            End If
        Next
        ' Deletions run only after the grouping loop has finished, so each Select above saw the
        ' complete table.
        If Not IsNothing(index1) Then
            For Each DataRowToDelete In index1
                dt4.Rows.Remove(DataRowToDelete)
            Next
        End If
        ' The kept rows become anonymous placeholders: StudentID 1, AM_Kanenas, the fixed last
        ' name, an empty class and no delay. Their TmSynd, Subject, Teacher and Period stay, and
        ' the side panels read those.
        If Not IsNothing(index2) Then
            For Each DataRowToModify In index2
                DataRowToModify("StudentID") = 1
                DataRowToModify("AM") = AM_Kanenas
                DataRowToModify("LastName") = "Κανένας"
                DataRowToModify("FirstName") = ""
                DataRowToModify("Class") = ""
                DataRowToModify("Delay") = 0
            Next
        End If

        ' Class students plus linked records, sorted by last name, first name and AM. Linked
        ' records get no row of their own; they are used to build LinkedIDs for the student whose
        ' AM they end with.
        Dim StudentsQuery = From Students In Students_
                  Where Students("Class") = CurClass OrElse IsolatedIDs.Contains(Students("StudentID"))
                  Order By Students("LastName"), Students("FirstName"), Students("AM")
                  Select StudentID = Students("StudentID"), AM = Students("AM"), LastName = Students("LastName"), FirstName = Students("FirstName") Distinct
        Dim studentList = StudentsQuery.ToList
        ' ctr1 numbers the printed rows and also controls the side panel. A panel for period
        ' ctr1\4+1 starts on rows 1, 5, 9, … 25 (periods 1 to 7) and spans those four rows.
        Dim ctr1 As Integer = 0

        For Each kvp In studentList
            ' Only students with an AM of at most AM_Length characters get a row.
            If kvp.AM.ToString.Length <= AM_Length Then
                ctr1 += 1
                'Στηλη (α/α)    
                LeftMargin = e.MarginBounds.Left
                sf1.Alignment = StringAlignment.Center

                TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 60, 20)
                e.Graphics.DrawString(ctr1, RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                LeftMargin += TextBoxRectangle.Width

                'Στηλη ΜΗΤΡΩΟ
                TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 60, 20)
                e.Graphics.DrawString(kvp.AM, RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                LeftMargin += TextBoxRectangle.Width

                'Στηλη ονοματεπωνυμου
                TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 180, 20)
                sf1.Alignment = StringAlignment.Near
                e.Graphics.DrawString(kvp.LastName & " " & kvp.FirstName, RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                sf1.Alignment = StringAlignment.Center
                LeftMargin += TextBoxRectangle.Width
                'Στήλη περίοδος/ώρα
                For Period As Integer = 1 To 8
                    Dim Period_ As Integer = Period
                    TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 40, 20)
                    Dim LinkedIDs As String = Nothing
                    ' Builds a comma list of StudentIDs of linked records ending in this student's
                    ' AM. Example: IDs 57 and 63 give "57, 63, ", trimmed by two characters to
                    ' "57, 63" for the IN filter. It is rebuilt identically for each of the eight
                    ' periods. The And does not short-circuit, so both comparisons are evaluated.
                    For Each kvp1 In studentList
                        If kvp.AM = Strings.Right(kvp1.AM, AM_Length) And (kvp1.AM.ToString.Length > AM_Length) Then
                            LinkedIDs += kvp1.StudentID & ", "
                        End If
                    Next
                    If Not IsNothing(LinkedIDs) Then LinkedIDs = Strings.Left(LinkedIDs, LinkedIDs.Length - 2)
                    Dim IsExistStudent_AbsencePeriod As Boolean = False
                    If IsNothing(LinkedIDs) Then
                        ' The existence check reads the full Absence_ table, not dt4. This keeps
                        ' the per-student marks independent of the grouping that deleted and
                        ' relabelled dt4 rows.
                        IsExistStudent_AbsencePeriod = Absence_.Select("StudentID = '" & kvp.StudentID & "' And AbDate = '" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "' And Period = " & Period_).Count > 0
                    Else
                        IsExistStudent_AbsencePeriod = Absence_.Select("(StudentID = '" & kvp.StudentID & "' OR StudentID IN (" & LinkedIDs & ")) And AbDate = '" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "' And Period = " & Period_).Count > 0
                    End If
                    If IsExistStudent_AbsencePeriod Then
                        ' kl is the number of distinct TmSynd, meaning parallel lessons, in this
                        ' period in the grouped dt4. If dt4 has no row for the period,
                        ' CopyToDataTable throws, t11 stays Nothing and kl stays 1. With kl 1 the
                        ' cell shows "+"; with more lessons it shows the subject instead.
                        Dim kl As Integer = 1

                        Dim t11 As DataTable = Nothing
                        If dt4.Rows.Count > 0 Then
                            Dim t12 As String = "Period=" & Period_
                            Try
                                t11 = dt4.Select(t12).CopyToDataTable
                                kl = t11.DefaultView.ToTable(True, "TmSynd").Rows.Count
                                t11 = t11.DefaultView.ToTable(True, "TmSynd", "Subject", "StudentID")
                            Catch ex As Exception

                            End Try
                        End If
                        Dim Delay As Integer = 0
                        Dim Permit As Boolean = False
                        Dim Uniform As Boolean = False
                        Dim Disturb As Boolean = False
                        Dim GoneToActivity As Boolean = False
                        Dim Suspended As Boolean = False
                        Dim SuspendedDescriptions() As String = Nothing
                        ' When both the student and a linked record are absent in this period,
                        ' only the first matching row supplies the delay and flags.
                        Dim AbsenceRows() As DataRow
                        If IsNothing(LinkedIDs) Then
                            AbsenceRows = Absence_.Select("StudentID = '" & kvp.StudentID & "' And AbDate = '" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "' And Period = " & Period_)
                        Else
                            AbsenceRows = Absence_.Select("(StudentID = '" & kvp.StudentID & "' OR StudentID IN (" & LinkedIDs & ")) And AbDate = '" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "' And Period = " & Period_)
                        End If
                        If AbsenceRows.Count > 0 Then
                            If AbsenceRows(0)("Delay") > 0 Then Delay = AbsenceRows(0)("Delay")
                            Permit = AbsenceRows(0)("ExcusePermit")
                            ' Each raised flag adds its marker to SuspendedDescriptions in the
                            ' fixed order i, ii, iii, iv, v, and sets the page-wide flag for the
                            ' legend. Example: Uniform and Disturb give {"ii","iii"}.
                            If Permit Then
                                BoolArray(0) = True
                                Dim NextIndex As Integer = 0
                                If Not IsNothing(SuspendedDescriptions) Then
                                    NextIndex = SuspendedDescriptions.Count
                                End If
                                ReDim Preserve SuspendedDescriptions(NextIndex)
                                SuspendedDescriptions(NextIndex) = "i"
                            End If
                            Uniform = AbsenceRows(0)("Uniform")
                            If Uniform Then
                                BoolArray(1) = True
                                Dim NextIndex As Integer = 0
                                If Not IsNothing(SuspendedDescriptions) Then
                                    NextIndex = SuspendedDescriptions.Count
                                End If
                                ReDim Preserve SuspendedDescriptions(NextIndex)
                                SuspendedDescriptions(NextIndex) = "ii"
                            End If
                            Disturb = AbsenceRows(0)("Disturb")
                            If Disturb Then
                                BoolArray(2) = True
                                Dim NextIndex As Integer = 0
                                If Not IsNothing(SuspendedDescriptions) Then
                                    NextIndex = SuspendedDescriptions.Count
                                End If
                                ReDim Preserve SuspendedDescriptions(NextIndex)
                                SuspendedDescriptions(NextIndex) = "iii"
                            End If
                            GoneToActivity = AbsenceRows(0)("GoneToActivity")
                            If GoneToActivity Then
                                BoolArray(3) = True
                                Dim NextIndex As Integer = 0
                                If Not IsNothing(SuspendedDescriptions) Then
                                    NextIndex = SuspendedDescriptions.Count
                                End If
                                ReDim Preserve SuspendedDescriptions(NextIndex)
                                SuspendedDescriptions(NextIndex) = "iv"
                            End If
                            ' Suspension is checked against dt5 using the StudentID and Period of
                            ' the absence row itself, so a linked record's row is matched under
                            ' its own ID.
                            Dim SuspendedRows() As DataRow = dt5.Select("StudentID =" & _
                                                             AbsenceRows(0)("StudentID") & _
                                                             " AND Period=" & AbsenceRows(0)("Period"))
                            Suspended = SuspendedRows.Count > 0
                            If Suspended Then
                                BoolArray(4) = True
                                Dim NextIndex As Integer = 0
                                If Not IsNothing(SuspendedDescriptions) Then
                                    NextIndex = SuspendedDescriptions.Count
                                End If
                                ReDim Preserve SuspendedDescriptions(NextIndex)
                                SuspendedDescriptions(NextIndex) = "v"
                            End If
                        End If
                        ' There are three exclusive layouts inside the 40×20 cell. With a delay
                        ' and no markers: "+" in a dotted left half and the delay number in the
                        ' right half. With markers and no delay: the marker stack. With both: "+"
                        ' in the first 10 units, the delay in the next 20 and the markers in the
                        ' last 10.
                        If kl = 1 Then
                            If Delay = 0 And IsNothing(SuspendedDescriptions) Then
                                e.Graphics.DrawString("+", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                            Else
                                If IsNothing(SuspendedDescriptions) Then
                                    TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 20, 20)
                                    e.Graphics.DrawRectangle(p, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                                    e.Graphics.DrawString("+", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                                    TextBoxRectangle = New RectangleF(LeftMargin + 20, TopMargin, 20, 20)
                                    e.Graphics.DrawString(Delay, RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                                    TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 40, 20)
                                End If
                                If Delay = 0 Then
                                    ' If flag 0 is set anywhere on the page so far, the left 20
                                    ' units get a dotted "+" box and the markers stack in the
                                    ' right 20. Otherwise the markers take the full 40 width.
                                    Dim FirstCellWidth As Integer = 20
                                    Dim LeftAddFixed As Integer = FirstCellWidth
                                    TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, FirstCellWidth, 20)
                                    If BoolArray(0) Then
                                        e.Graphics.DrawRectangle(p, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                                        e.Graphics.DrawString("+", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                                    Else
                                        FirstCellWidth = 40
                                        LeftAddFixed = 0
                                    End If
                                    For i As Integer = 0 To SuspendedDescriptions.Count - 1
                                        ' Here * binds tighter than \. With n markers each slice
                                        ' is 20\n high and starts at (i×20)\n. Example: 3 markers
                                        ' give height 6 at offsets 0, 6 and 13.
                                        TextBoxRectangle = New RectangleF(LeftMargin + LeftAddFixed, TopMargin + i * 20 \ SuspendedDescriptions.Count, FirstCellWidth, 20 \ (SuspendedDescriptions.Count))
                                        e.Graphics.DrawRectangle(p, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                                        e.Graphics.DrawString(SuspendedDescriptions(i), RegularFontExtraSmall, RegularFontBrush, TextBoxRectangle, sf1)
                                    Next
                                    ' The rectangle is reset to the full cell so the solid border
                                    ' at the end of the period loop outlines the whole 40×20 cell
                                    ' and LeftMargin advances by exactly 40.
                                    TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 40, 20)
                                End If
                                If Delay <> 0 And Not IsNothing(SuspendedDescriptions) Then
                                    TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 40 / 4, 20)
                                    e.Graphics.DrawRectangle(p, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                                    e.Graphics.DrawString("+", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                                    TextBoxRectangle = New RectangleF(LeftMargin + 40 / 4, TopMargin, 40 / 2, 20)
                                    e.Graphics.DrawString(Delay, RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                                    For i As Integer = 0 To SuspendedDescriptions.Count - 1
                                        TextBoxRectangle = New RectangleF(LeftMargin + 3 * 40 / 4, TopMargin + i * 20 \ SuspendedDescriptions.Count, 40 / (2 * 2), 20 \ (SuspendedDescriptions.Count))
                                        e.Graphics.DrawRectangle(p, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                                        e.Graphics.DrawString(SuspendedDescriptions(i), RegularFontExtraSmall, RegularFontBrush, TextBoxRectangle, sf1)
                                    Next
                                    TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 40, 20)
                                End If
                            End If
                        Else
                            ' With parallel lessons the cell shows the Subject of this student's
                            ' row, or a linked record's row, from t11. SubjectText stays empty
                            ' when grouping left no row for them in this period.
                            Dim StudentRows() As DataRow
                            Dim StudentFilter As String
                            If IsNothing(LinkedIDs) Then
                                StudentFilter = "StudentID = '" & kvp.StudentID & "'"
                            Else
                                StudentFilter = "StudentID = '" & kvp.StudentID & "' OR StudentID IN (" & LinkedIDs & ")"
                            End If
                            Dim SubjectText As String = ""
                            If t11.Rows.Count > 0 Then
                                StudentRows = t11.Select(StudentFilter)
                                Dim dtStudent As DataTable = Nothing
                                If StudentRows.Count > 0 Then
                                    dtStudent = StudentRows.CopyToDataTable
                                End If
                                If Not IsNothing(dtStudent) Then
                                    If dtStudent.Rows.Count > 0 Then SubjectText = dtStudent.Rows(0)("Subject")
                                End If
                            End If
                            If Delay = 0 And IsNothing(SuspendedDescriptions) Then
                                e.Graphics.DrawString(SubjectText, RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                            Else
                                If IsNothing(SuspendedDescriptions) Then
                                    TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 20, 20)
                                    e.Graphics.DrawRectangle(p, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                                    e.Graphics.DrawString(SubjectText, RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                                    TextBoxRectangle = New RectangleF(LeftMargin + 20, TopMargin, 20, 20)
                                    e.Graphics.DrawString(Delay, RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                                    TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 40, 20)
                                End If
                                Dim FirstCellWidth As Integer = 20
                                Dim LeftAddFixed As Integer = FirstCellWidth
                                If Delay = 0 Then
                                    TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, FirstCellWidth, 20)
                                    If BoolArray(0) Then
                                        e.Graphics.DrawRectangle(p, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                                        e.Graphics.DrawString(SubjectText, RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                                    Else
                                        FirstCellWidth = 40
                                        LeftAddFixed = 0
                                    End If
                                    For i As Integer = 0 To SuspendedDescriptions.Count - 1
                                        TextBoxRectangle = New RectangleF(LeftMargin + LeftAddFixed, TopMargin + i * 20 \ SuspendedDescriptions.Count, FirstCellWidth, 20 \ (SuspendedDescriptions.Count))
                                        e.Graphics.DrawRectangle(p, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                                        e.Graphics.DrawString(SuspendedDescriptions(i), RegularFontExtraSmall, RegularFontBrush, TextBoxRectangle, sf1)
                                    Next
                                    TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 40, 20)
                                End If
                                If Delay <> 0 And Not IsNothing(SuspendedDescriptions) Then
                                    TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 40 / 4, 20)
                                    e.Graphics.DrawRectangle(p, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                                    e.Graphics.DrawString(SubjectText, RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                                    TextBoxRectangle = New RectangleF(LeftMargin + 40 / 4, TopMargin, 40 / 2, 20)
                                    e.Graphics.DrawString(Delay, RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                                    For i As Integer = 0 To SuspendedDescriptions.Count - 1
                                        TextBoxRectangle = New RectangleF(LeftMargin + 3 * 40 / 4, TopMargin + i * 20 \ SuspendedDescriptions.Count, 40 / (2 * 2), 20 \ (SuspendedDescriptions.Count))
                                        e.Graphics.DrawRectangle(p, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                                        e.Graphics.DrawString(SuspendedDescriptions(i), RegularFontExtraSmall, RegularFontBrush, TextBoxRectangle, sf1)
                                    Next
                                    TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 40, 20)
                                End If
                            End If
                        End If
                    Else
                        ' A period without an absence draws nothing. The solid border below still
                        ' draws the empty cell.
                        e.Graphics.DrawString("", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                    End If
                    ' This border uses whatever rectangle the branch above left behind, which is
                    ' why every branch ends by resetting it to LeftMargin, TopMargin, 40, 20.
                    e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                    LeftMargin += TextBoxRectangle.Width
                Next

                sf1.Alignment = StringAlignment.Center
                ' The two 40-wide cells under the Δ and Α headers are left blank.
                TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 40, 20)
                e.Graphics.DrawString("", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                LeftMargin += TextBoxRectangle.Width

                'Στήλη περίοδος/ώρα
                sf1.Alignment = StringAlignment.Center
                TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 40, 20)
                e.Graphics.DrawString("", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                ' A side panel starts here. Example: row 5 gives period 5\4+1 = 2 and row 25 gives
                ' period 7. The ctr1 <= 25 limit keeps this loop from starting a panel for period
                ' 8, which gets its own panel below the signature row.
                If (ctr1 - 1) Mod 4 = 0 AndAlso ctr1 <= 25 Then
                    Dim kl As Integer = 1

                    Dim t11 As DataTable = Nothing
                    If dt4.Rows.Count > 0 Then
                        Dim PeriodFilter As String = "Period=" & ctr1 \ 4 + 1
                        Try
                            t11 = dt4.Select(PeriodFilter).CopyToDataTable
                            kl = t11.DefaultView.ToTable(True, "TmSynd").Rows.Count
                            t11 = t11.DefaultView.ToTable(True, "TmSynd")
                        Catch ex As Exception

                        End Try
                    End If
                    ' More than six parallel lessons switch the panel to a 6pt font. The 8pt font
                    ' is disposed and recreated after every panel, whether or not it was shrunk.
                    If kl > 6 Then RegularFontSmall.Dispose() : RegularFontSmall = New Font(RegularFontName, 6, RegularFontStyleNormal)
                    ' TextBoxRectangle is still the Α cell, so adding its width puts the panel's
                    ' left edge right after the 700-wide grid. y1 and x1 save the cursor
                    ' (converted to Integer) so the student row can continue from the same spot.
                    LeftMargin += TextBoxRectangle.Width
                    Dim y1 As Integer = TopMargin
                    Dim x1 As Integer = LeftMargin
                    ' Each lesson c gets a band 80/kl high. 80 is four student rows of 20.
                    ' Example: kl = 3 gives three bands of about 26.7. On the first lesson each
                    ' column also gets a solid 80-high outline, and every band gets a dotted box.
                    For c As Integer = 1 To kl

                        Dim t12 As String = "Period=" & ctr1 \ 4 + 1
                        Dim t8 As DataTable = Nothing
                        Try
                            ' t8 holds the distinct (TmSynd, Teacher, Subject) rows for the
                            ' period. Because it is distinct on more columns than the count kl, it
                            ' has at least kl rows, so Rows(c - 1) stays in range.
                            t8 = dt4.Select(t12).CopyToDataTable
                            t8 = t8.DefaultView.ToTable(True, "TmSynd", "Teacher", "Subject")
                        Catch ex As Exception

                        End Try
                        sf1.Alignment = StringAlignment.Center
                        If c = 1 Then  'Πρώτο μάθημα
                            TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 103, 80)
                            e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                        End If

                        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 103, 80 / kl)
                        e.Graphics.DrawString(If(Not IsNothing(t8), GetSubject(ctr1 \ 4 + 1, t8.Rows(c - 1).Item("Subject"), today), ""), RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                        e.Graphics.DrawRectangle(p, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)

                        Dim p11 As DataTable = Nothing
                        If Not IsNothing(t8) Then
                            Try
                                ' The taught material shown is the Content of the first
                                ' TaughtMaterial_ row for this teacher, date and period. With no
                                ' match, CopyToDataTable throws, p11 stays Nothing and the band is
                                ' left empty.
                                p11 = TaughtMaterial_.Select(
                                                        "Teacher = '" & t8.Rows(c - 1).Item("Teacher") & _
                                                        "' And Dte = '" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & _
                                                        "' And Period = " & ctr1 \ 4 + 1
                                                    ).CopyToDataTable
                            Catch ex As Exception

                            End Try
                        End If
                        LeftMargin += TextBoxRectangle.Width
                        sf1.Alignment = StringAlignment.Center
                        If c = 1 Then  'Πρώτο μάθημα
                            TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 120, 80)
                            e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                        End If
                        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 120, 80 / kl)
                        e.Graphics.DrawString(If(Not IsNothing(p11), p11.Rows(0).Item("Content"), ""), RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                        e.Graphics.DrawRectangle(p, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)

                        LeftMargin += TextBoxRectangle.Width

                        sf1.Alignment = StringAlignment.Center
                        ' The period number cell is 18 wide and spans the full 80 height. It is
                        ' drawn only with the first lesson.
                        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 18, 80)
                        If c = 1 Then  'Πρώτο μάθημα
                            e.Graphics.DrawString(ctr1 \ 4 + 1, RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                            e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                        End If
                        LeftMargin += TextBoxRectangle.Width

                        sf1.Alignment = StringAlignment.Center
                        ' The teacher's name is pinned to the top of its band, and vertical
                        ' centering is restored right after so later cells are unaffected.
                        sf1.LineAlignment = StringAlignment.Near
                        If c = 1 Then  'Πρώτο μάθημα
                            TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 120, 80)
                            e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                        End If
                        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 120, 80 / kl)
                        e.Graphics.DrawString(If(Not IsNothing(t8), t8.Rows(c - 1).Item("Teacher"), ""), RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                        e.Graphics.DrawRectangle(p, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                        sf1.LineAlignment = StringAlignment.Center
                        ' Moves down one band for the next lesson and returns to the panel's left
                        ' edge.
                        TopMargin += TextBoxRectangle.Height
                        LeftMargin = x1
                    Next
                    ' The cursor goes back to the student row. A zero-width, 20-high rectangle
                    ' makes the TopMargin step below advance exactly one row, the same as rows
                    ' without a panel.
                    LeftMargin = x1
                    TopMargin = y1
                    TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 0, 20)
                    RegularFontSmall.Dispose()
                    RegularFontSmall = New Font(RegularFontName, 8, RegularFontStyleNormal)
                End If
                'Τέλος στήλης περίοδος/ώρα
                TopMargin += TextBoxRectangle.Height
            End If
        Next
        ' Empty rows fill the grid to 26 rows, keeping the page height and the period 1 to 7
        ' panels in place. Example: with 10 students, filler rows 11 to 26 carry the panels for
        ' periods 4 to 7 (rows 13, 17, 21 and 25).
        While ctr1 < 26
            ctr1 += 1
            'Στηλη (α/α)    
            LeftMargin = e.MarginBounds.Left
            sf1.Alignment = StringAlignment.Center

            TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 60, 20)
            e.Graphics.DrawString("", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
            e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
            LeftMargin += TextBoxRectangle.Width

            'Στηλη ΜΗΤΡΩΟ
            TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 60, 20)
            e.Graphics.DrawString("", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
            e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
            LeftMargin += TextBoxRectangle.Width

            'Στηλη ονοματεπωνυμου
            TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 180, 20)
            e.Graphics.DrawString("", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
            e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
            LeftMargin += TextBoxRectangle.Width
            'Στήλη περίοδος/ώρα
            For Period As Integer = 1 To 8
                TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 40, 20)
                e.Graphics.DrawString("", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                LeftMargin += TextBoxRectangle.Width
            Next

            sf1.Alignment = StringAlignment.Center
            TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 40, 20)
            e.Graphics.DrawString("", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
            e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
            LeftMargin += TextBoxRectangle.Width

            'Στήλη περίοδος/ώρα
            sf1.Alignment = StringAlignment.Center
            TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 40, 20)
            e.Graphics.DrawString("", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
            e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
            ' Same panel as for student rows, but without the 25-row limit and without the font
            ' change. ctr1 ends at 26 here, so the last panel starts at row 25 for period 7.
            If (ctr1 - 1) Mod 4 = 0 Then
                Dim kl As Integer = 1

                Dim t11 As DataTable = Nothing
                If dt4.Rows.Count > 0 Then
                    Dim PeriodFilter As String = "Period=" & ctr1 \ 4 + 1
                    Try
                        t11 = dt4.Select(PeriodFilter).CopyToDataTable
                        kl = t11.DefaultView.ToTable(True, "TmSynd").Rows.Count
                        t11 = t11.DefaultView.ToTable(True, "TmSynd")
                    Catch ex As Exception

                    End Try
                End If
                LeftMargin += TextBoxRectangle.Width
                Dim y1 As Integer = TopMargin
                Dim x1 As Integer = LeftMargin
                For c As Integer = 1 To kl

                    Dim t12 As String = "Period=" & ctr1 \ 4 + 1
                    Dim t8 As DataTable = Nothing
                    Try
                        t8 = dt4.Select(t12).CopyToDataTable
                        t8 = t8.DefaultView.ToTable(True, "TmSynd", "Teacher", "Subject")
                    Catch ex As Exception
                    End Try
                    sf1.Alignment = StringAlignment.Center
                    If c = 1 Then  'Πρώτο μάθημα
                        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 103, 80)
                        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                    End If

                    TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 103, 80 / kl)
                    e.Graphics.DrawString(If(Not IsNothing(t8), GetSubject(ctr1 \ 4 + 1, t8.Rows(c - 1).Item("Subject"), today), ""), RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                    e.Graphics.DrawRectangle(p, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)

                    Dim p11 As DataTable = Nothing
                    If Not IsNothing(t8) Then
                        Try
                            p11 = TaughtMaterial_.Select("Teacher = '" & t8.Rows(c - 1).Item("Teacher") & "' And Dte = '" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "' And Period = " & ctr1 \ 4 + 1).CopyToDataTable
                        Catch ex As Exception
                        End Try
                    End If
                    LeftMargin += TextBoxRectangle.Width
                    sf1.Alignment = StringAlignment.Center
                    If c = 1 Then  'Πρώτο μάθημα
                        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 120, 80)
                        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                    End If
                    TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 120, 80 / kl)
                    e.Graphics.DrawString(If(Not IsNothing(p11), p11.Rows(0).Item("Content"), ""), RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                    e.Graphics.DrawRectangle(p, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)

                    LeftMargin += TextBoxRectangle.Width

                    sf1.Alignment = StringAlignment.Center
                    TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 18, 80)
                    If c = 1 Then  'Πρώτο μάθημα
                        e.Graphics.DrawString(ctr1 \ 4 + 1, RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                    End If
                    LeftMargin += TextBoxRectangle.Width

                    sf1.Alignment = StringAlignment.Center
                    sf1.LineAlignment = StringAlignment.Near
                    If c = 1 Then  'Πρώτο μάθημα
                        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 120, 80)
                        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                    End If
                    TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 120, 80 / kl)
                    e.Graphics.DrawString(If(Not IsNothing(t8), t8.Rows(c - 1).Item("Teacher"), ""), RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                    e.Graphics.DrawRectangle(p, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                    sf1.LineAlignment = StringAlignment.Center
                    TopMargin += TextBoxRectangle.Height
                    LeftMargin = x1
                Next
                LeftMargin = x1
                TopMargin = y1
                TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 0, 20)
            End If
            'Τέλος στήλης περίοδος/ώρα
            TopMargin += TextBoxRectangle.Height
        End While
        LeftMargin = e.MarginBounds.Left
        ' A 700-wide, 2-high rule under the grid, followed by the totals row. Its label is 300
        ' wide, matching the first three columns.
        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 700, 2)
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
        TopMargin += TextBoxRectangle.Height
        sf1.Alignment = StringAlignment.Far
        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 300, 20)
        e.Graphics.DrawString("ΣΥΝΟΛΟ ΑΠΟΝΤΩΝ ΜΑΘΗΤΩΝ ΠΕΡΙΟΔΟΥ", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
        sf1.Alignment = StringAlignment.Center
        LeftMargin += TextBoxRectangle.Width
        For Period As Integer = 1 To 8
            Dim Period_ As Integer = Period
            Dim SuspendedAbs As Integer = 0
            Dim NonSuspendedAbs As Integer = 0
            ' Mult = 10^AM_Length. For a non-negative numeric AM, AM \ Mult = 0 exactly when it
            ' has at most AM_Length digits. Example: with AM_Length 3, Mult is 1000, so 456 gives
            ' 0 and 7456 gives 7.
            Dim Mult As Long = 1
            For m As Integer = 1 To AM_Length
                Mult *= 10
            Next
            Try
                ' Enumerating AbsenceQuery runs it again on the unchanged source tables, so the
                ' totals ignore the grouping applied to dt4. A non-numeric AM makes the \ throw;
                ' the catch then leaves the count at 0.
                Dim RegularAbsences = (From qab In AbsenceQuery
                                       Join Students In Students_
                                           On qab.AM Equals Students("AM")
                                       Where qab.Period = Period_ AndAlso Students("AM") \ Mult = 0 AndAlso qab.AM <> AM_Kanenas
                                       Select qab).ToList
                SuspendedAbs = RegularAbsences.Count
            Catch ex As Exception

            End Try
            Try
                Dim IsolatedAbsences = (From qab In AbsenceQuery
                                        Join Students In Students_
                                            On qab.AM Equals Students("AM")
                                        Where qab.Period = Period_ AndAlso Not (Students("AM") \ Mult = 0)
                                        Select qab).ToList
                NonSuspendedAbs = IsolatedAbsences.Count
            Catch ex As Exception

            End Try
            ' The left value becomes the first count minus the second. Example: 5 short-AM
            ' absences and 2 long-AM ones in a period show as 3 and 2. A zero is printed as blank.
            ' If the second count is 0, the first count fills a single 40-wide cell.
            SuspendedAbs -= NonSuspendedAbs
            Dim SuspendedAbsText As String = If(SuspendedAbs = 0, "", SuspendedAbs)
            Dim NonSuspendedAbsText As String = If(NonSuspendedAbs = 0, "", NonSuspendedAbs)
            If NonSuspendedAbs = 0 Then
                TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 40, 20)
                e.Graphics.DrawString(SuspendedAbsText, RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                LeftMargin += TextBoxRectangle.Width
            Else
                TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 40 / 2, 20)
                e.Graphics.DrawRectangle(p, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                e.Graphics.DrawString(SuspendedAbsText, RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                TextBoxRectangle = New RectangleF(LeftMargin + 40 / 2, TopMargin, 40 / 2, 20)
                e.Graphics.DrawString(NonSuspendedAbsText, RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 40, 20)
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
                LeftMargin += TextBoxRectangle.Width
            End If
        Next
        TopMargin += TextBoxRectangle.Height
        sf1.Alignment = StringAlignment.Far
        LeftMargin = e.MarginBounds.Left
        ' Signature row: a 300-wide label and eight empty 40-wide cells, all 30 high.
        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 300, 30)
        e.Graphics.DrawString("ΜΟΝΟΓΡΑΦΗ ΚΑΘΗΓΗΤΗ/ΤΡΙΑΣ", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
        sf1.Alignment = StringAlignment.Center
        LeftMargin += TextBoxRectangle.Width
        For Period As Integer = 1 To 8
            TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 40, 30)
            e.Graphics.DrawString("", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
            e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
            LeftMargin += TextBoxRectangle.Width
        Next
        ' The cursor is moved so the period 8 panel continues the side panel column. After the
        ' signature row, LeftMargin is left+620; adding 80 gives left+700. Counting from the first
        ' student row's top, TopMargin goes to 26×20+2+20+20 = 562, and subtracting 2 gives 560,
        ' exactly where the period 7 panel (rows 25 to 28) ends.
        TopMargin += 20

        LeftMargin += 80
        TopMargin -= 2
        Dim part3 As Boolean = True
        Dim part As Integer = 1
        Dim dtPeriod8 As DataTable = Nothing
        ' part is the number of distinct TmSynd in period 8. If dt4 has no period 8 rows, part
        ' stays 1 and a single empty band is drawn.
        If dt4.Rows.Count > 0 Then
            Dim t12 As String = "Period=" & 8
            Try
                dtPeriod8 = dt4.Select(t12).CopyToDataTable
                part = dtPeriod8.DefaultView.ToTable(True, "TmSynd").Rows.Count
                dtPeriod8 = dtPeriod8.DefaultView.ToTable(True, "TmSynd")
            Catch ex As Exception

            End Try
        End If
        Dim y As Integer = TopMargin
        Dim x As Integer = LeftMargin
        ' Period 8 panel, built like the others but 82 high and fixed to period 8. Here the
        ' teacher band is outlined with the solid pen rather than the dotted one.
        For c As Integer = 1 To part

            Dim t12 As String = "Period=" & 8
            Dim t8 As DataTable = Nothing
            Dim t13 As DataTable = Nothing
            Try
                t8 = dt4.Select(t12).CopyToDataTable
                t8 = t8.DefaultView.ToTable(True, "TmSynd", "Teacher", "Subject")
            Catch ex As Exception
            End Try
            sf1.Alignment = StringAlignment.Center
            If c = 1 Then  'Πρώτο μάθημα
                TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 103, 82)
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
            End If
            TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 103, 82 / part)
            e.Graphics.DrawString(If(Not IsNothing(t8), GetSubject(8, t8.Rows(c - 1).Item("Subject"), today), ""), RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
            e.Graphics.DrawRectangle(p, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)

            If Not IsNothing(t8) Then
                Try
                    t13 = TaughtMaterial_.Select(
                                            "Teacher = '" & t8.Rows(c - 1).Item("Teacher") & _
                                            "' And Dte = '" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & _
                                            "' And Period = " & 8
                                        ).CopyToDataTable
                Catch ex As Exception
                End Try
            End If
            LeftMargin += TextBoxRectangle.Width
            sf1.Alignment = StringAlignment.Center
            If c = 1 Then  'Πρώτο μάθημα
                TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 120, 82)
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
            End If
            TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 120, 82 / part)
            e.Graphics.DrawString(If(Not IsNothing(t13), t13.Rows(0).Item("Content"), ""), RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
            e.Graphics.DrawRectangle(p, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)

            LeftMargin += TextBoxRectangle.Width

            sf1.Alignment = StringAlignment.Center
            TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 18, 82)
            If c = 1 Then  'Πρώτο μάθημα
                e.Graphics.DrawString(8, RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
            End If
            LeftMargin += TextBoxRectangle.Width

            sf1.Alignment = StringAlignment.Center
            sf1.LineAlignment = StringAlignment.Near
            If c = 1 Then  'Πρώτο μάθημα
                TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 120, 82)
                e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
            End If
            TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 120, 82 / part)
            e.Graphics.DrawString(If(Not IsNothing(t8), t8.Rows(c - 1).Item("Teacher"), ""), RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
            e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
            sf1.LineAlignment = StringAlignment.Center
            TopMargin += TextBoxRectangle.Height
            LeftMargin = x
        Next
        ' After the panel the cursor goes back to its top. The next steps give y + 2 − 30 + 40 = y
        ' + 12, which is the bottom of the 30-high signature row, so the remarks box starts
        ' directly under it.
        LeftMargin = x
        TopMargin = y

        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 0, 20)
        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 0, 40)
        TopMargin += 2
        TopMargin -= 30

        TopMargin += TextBoxRectangle.Height
        sf1.Alignment = StringAlignment.Near
        sf1.LineAlignment = StringAlignment.Near
        LeftMargin = e.MarginBounds.Left
        ' The remarks box is 700×70. Each legend line printed inside it is 18 high, starts 100
        ' units in and is stacked downward. A line appears only if its marker was used in some
        ' cell on this page.
        TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 700, 20 * 3.5)
        e.Graphics.DrawString("Παρατηρήσεις:", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, TextBoxRectangle.Left, TextBoxRectangle.Top, TextBoxRectangle.Width, TextBoxRectangle.Height)
        sf1.Alignment = StringAlignment.Near
        sf1.LineAlignment = StringAlignment.Center
        LeftMargin = e.MarginBounds.Left + 100
        If BoolArray(0) Then
            TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 600, 18)
            e.Graphics.DrawString("  i. Ο μαθητής/τρια παρουσίασε Άδεια εξόδου.", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
            TopMargin += TextBoxRectangle.Height
        End If
        If BoolArray(1) Then
            TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 600, 18)
            e.Graphics.DrawString(" ii. Ο μαθητής/τρια δεν φορούσε την προβλεπόμενη στολή.", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
            TopMargin += TextBoxRectangle.Height
        End If
        If BoolArray(2) Then
            TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 600, 18)
            e.Graphics.DrawString("iii. Ο μαθητής/τρια παρουσίασε ενοχλητική συμπεριφορά κατά τη διάρκεια του μαθήματος.", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
            TopMargin += TextBoxRectangle.Height
        End If
        If BoolArray(3) Then
            TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 600, 18)
            e.Graphics.DrawString("iv. Ο μαθητής/τρια απουσίαζε σε δηλωμένη δραστηριότητα του σχολείου.", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
            TopMargin += TextBoxRectangle.Height
        End If
        If BoolArray(4) Then
            TextBoxRectangle = New RectangleF(LeftMargin, TopMargin, 600, 18)
            e.Graphics.DrawString("v. Ο μαθητής/τρια είναι τιμωρημένος/η με αποβολή.", RegularFontSmall, RegularFontBrush, TextBoxRectangle, sf1)
            TopMargin += TextBoxRectangle.Height
        End If
        ' Moves to the next class. HasMorePages makes the print engine call this handler again for
        ' CurSel(LastRec1). CurSel is rebuilt on every call, so the class order must come out the
        ' same each time.
        LastRec1 += 1
        If CurSel.Count > LastRec1 Then
            e.HasMorePages = True
        End If
        ' Releases the fonts, format and pen made for this page. RegularFontSmall here is
        ' whichever instance was created last.
        DisposeAll(RegularFontNormal, RegularFontSpecial, RegularFontSmall, RegularFontExtraSmall, sf1, p)
    End Sub


End Class
