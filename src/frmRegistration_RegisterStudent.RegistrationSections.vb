' Draws one registration block of a student's record card onto a printed page, and handles a few
' of the registration form's menu, toolbar and input events. PrintP2 reads the student's AM and
' all of that student's registrations through RunSqlAccessR, then picks the row for one class
' level. It lays the block out top to bottom by moving a running x/y pen position, and hands y
' back to the caller so the next block starts underneath. The event handlers reach the shared
' _StudentID field and the prevemaillength counter, and pass on to FileNew, FileOpen, FileSave and
' LoadStudent.
Imports Melvirel.MyModule
Imports System.Data.OleDb
Imports System.Drawing.Printing

Partial Public Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the block for class level RecToPrint (0, 1 or 2), as a first-registration part and a
    ''' re-registration part, starting at y. Because y is ByRef, on return it holds the position
    ''' just below the closing double line. An index outside 0 to 2 throws when the Classes arrays
    ''' are indexed.
    ''' </summary>
    Private Sub PrintP2(RecToPrint As Integer, e As System.Drawing.Printing.PrintPageEventArgs, ByRef y As Integer)

        Dim x As Integer = e.MarginBounds.Left
        Dim rectF1 As RectangleF
        Dim format1 As New StringFormat(StringFormatFlags.LineLimit) With {.Trimming = StringTrimming.EllipsisCharacter, .LineAlignment = StringAlignment.Center}
        Dim Font1 As New Font("Arial", 14, FontStyle.Bold)
        Dim Font2 As New Font("Arial", 10, FontStyle.Regular)
        Dim Font3 As New Font("Arial", 10, FontStyle.Bold)
        Dim sqref As String = ""
        Dim GreekBrush1 As Brush = Brushes.Black
        Dim GreekBrush2 As Brush = Brushes.Gray
        Dim GreekBrush3 As Brush = Brushes.Gray
        Dim GreekPen1 As Pen = Pens.Black
        Dim GreekPen2 As Pen = Pens.Gray

        Dim CurrentBrush As Brush = GreekBrush1
        Dim CurrentPen As Pen = GreekPen1

        ' Rows(0) is read without a check, so the student in _StudentID must exist or this throws.
        sqref = "SELECT tblRegistration_StudentsID,AM FROM tblRegistration_Students WHERE tblRegistration_StudentsID=" & _StudentID
        Dim qd As DataTable
        Dim AM As String, qdr As DataTable
        qd = RunSqlAccessR(sqref, -10, 0)
        AM = qd.Rows(0)("AM")
        ' Rows come back ordered by SchoolYear, so the last row of qdr is the latest year.
        ' LastRecord below depends on that.
        sqref = "Select tblRegistration_RegistrationID
      ,AM
      ,Class
      ,Segment
      ,SchoolYear
      ,RegistrationNumber
      ,SchoolOfOrigin
      ,Promoted
      ,Katetaxthi
      ,TransferSubjects
      ,Comments
      ,ReceiptNo
      ,RegDate
      ,Registrant
      ,reSchoolYear
      ,reSegment
      ,reRegDate
      ,reRegistrant
      ,reReceiptNo
      ,ExcursionReceiptNo
      ,ExcursionreReceiptNo
  From tblRegistration_Registration
Where AM = " & AM & " 
  order by SchoolYear"

        qdr = RunSqlAccessR(sqref, -10, 0)

        ' The Class column is matched by prefix against four spellings of the same level, tried in
        ' order: Greek letters, Latin letters with Γ, digits, then Δ/Ε/ΣΤ. The first spelling with
        ' any match supplies dr, so for RecToPrint = 1 a class "B1" is found only after "Β%"
        ' returns nothing.
        Dim Classes() As String = {"Α", "Β", "Γ"}
        Dim Classes1() As String = {"A", "B", "Γ"}
        Dim Classes2() As String = {"1", "2", "3"}
        Dim Classes3() As String = {"Δ", "Ε", "ΣΤ"}
        Dim dr As DataRow = Nothing
        If qdr.Rows.Count > 0 Then
            Dim qdr1() As DataRow = qdr.Select("Class Like '" & Classes(RecToPrint) & "%'")
            If qdr1.Length > 0 Then dr = qdr1(0)
            If qdr1.Length = 0 Then
                qdr1 = qdr.Select("Class Like '" & Classes1(RecToPrint) & "%'")
                If qdr1.Length > 0 Then dr = qdr1(0)
            End If
            If qdr1.Length = 0 Then
                qdr1 = qdr.Select("Class Like '" & Classes2(RecToPrint) & "%'")
                If qdr1.Length > 0 Then dr = qdr1(0)
            End If
            If qdr1.Length = 0 Then
                qdr1 = qdr.Select("Class Like '" & Classes3(RecToPrint) & "%'")
                If qdr1.Length > 0 Then dr = qdr1(0)
            End If
        End If

        ' The row is treated as current only when it is the latest registration. dr stays Nothing
        ' when no spelling matched, and then LastRecord is False.
        Dim LastRecord As Boolean = If(Not IsNothing(dr) And qdr.Rows.Count > 0, Object.Equals(dr, qdr.Rows(qdr.Rows.Count - 1)), False)
        ' DBNull.ToString() gives "", so a null reReceiptNo also counts as not re-registered. The
        ' first part is printed in black only for the latest row that has no re-registration.
        Dim ShowFirstPart As Boolean = LastRecord And Not IsNothing(dr) AndAlso dr("reReceiptNo").ToString() = ""
        ' Both assignments belong to the single-line If, so the whole first part turns gray when
        ' it is not the active one.
        If Not ShowFirstPart Then CurrentBrush = GreekBrush2 : CurrentPen = GreekPen2

        rectF1 = New RectangleF(x, y, 300, 20)
        If RecToPrint = 0 Then e.Graphics.DrawString("Πρώτη Εγγραφή", Font1, CurrentBrush, rectF1, format1)
        If RecToPrint = 1 Then e.Graphics.DrawString("Δεύτερη Εγγραφή", Font1, CurrentBrush, rectF1, format1)
        If RecToPrint = 2 Then e.Graphics.DrawString("Τρίτη Εγγραφή", Font1, CurrentBrush, rectF1, format1)
        y = y + rectF1.Height

        ' Four label/value pairs share one row, each a quarter of the margin width. For example, a
        ' width of 650 gives w = 162 after Integer conversion, so the class value gets 162 - 50 =
        ' 112.
        Dim w As Integer = e.MarginBounds.Width / 4

        rectF1 = New RectangleF(x, y, 50, 20)
        e.Graphics.DrawString("ΤΑΞΗ: ", Font2, CurrentBrush, rectF1, format1)
        x = x + rectF1.Width
        rectF1 = New RectangleF(x, y, w - 50, 20)
        If Not IsNothing(dr) Then e.Graphics.DrawString(dr("Class"), Font3, CurrentBrush, rectF1, format1)
        x = x + rectF1.Width
        rectF1 = New RectangleF(x, y, 55, 20)
        e.Graphics.DrawString("Τμήμα: ", Font2, CurrentBrush, rectF1, format1)
        x = x + rectF1.Width
        rectF1 = New RectangleF(x, y, w - 55, 20)
        If Not IsNothing(dr) Then e.Graphics.DrawString(dr("Segment"), Font3, CurrentBrush, rectF1, format1)
        x = x + rectF1.Width
        rectF1 = New RectangleF(x, y, 100, 20)
        e.Graphics.DrawString("Σχολικό Έτος: ", Font2, CurrentBrush, rectF1, format1)
        x = x + rectF1.Width
        rectF1 = New RectangleF(x, y, w - 100, 20)
        If Not IsNothing(dr) Then e.Graphics.DrawString(dr("SchoolYear"), Font3, CurrentBrush, rectF1, format1)
        x = x + rectF1.Width
        rectF1 = New RectangleF(x, y, 95, 20)
        e.Graphics.DrawString("Αρ. Μητρώου: ", Font2, CurrentBrush, rectF1, format1)
        x = x + rectF1.Width
        rectF1 = New RectangleF(x, y, w - 100, 20)
        If Not IsNothing(dr) Then e.Graphics.DrawString(dr("RegistrationNumber"), Font3, CurrentBrush, rectF1, format1)

        x = e.MarginBounds.Left
        y = y + rectF1.Height
        rectF1 = New RectangleF(x, y, 140, 20)
        e.Graphics.DrawString("Σχολείο προέλευσης: ", Font2, CurrentBrush, rectF1, format1)
        x = x + rectF1.Width
        ' Width = right margin minus x, which stretches the value to the right margin whatever x
        ' has reached.
        rectF1 = New RectangleF(x, y, e.MarginBounds.Width - x + e.MarginBounds.Left, 20)
        If Not IsNothing(dr) Then e.Graphics.DrawString(dr("SchoolOfOrigin"), Font3, CurrentBrush, rectF1, format1)
        x = e.MarginBounds.Left : y = y + rectF1.Height
        rectF1 = New RectangleF(x, y, e.MarginBounds.Width - x + e.MarginBounds.Left, 20)
        e.Graphics.DrawString("Προήχθη", Font3, CurrentBrush, rectF1, format1)
        x = e.MarginBounds.Left : y = y + rectF1.Height
        ' Comments may wrap, so they are top-aligned in a 60-high box. Alignment goes back to
        ' Center straight after.
        format1.LineAlignment = StringAlignment.Near
        rectF1 = New RectangleF(x, y, 100, 40)
        e.Graphics.DrawString("Παρατηρήσεις: ", Font2, CurrentBrush, rectF1, format1)
        x = x + rectF1.Width
        rectF1 = New RectangleF(x, y, 3 * e.MarginBounds.Width / 4 - x, 60)
        If Not IsNothing(dr) Then e.Graphics.DrawString(dr("Comments"), Font3, CurrentBrush, rectF1, format1)
        format1.LineAlignment = StringAlignment.Center

        format1.Alignment = StringAlignment.Far

        ' y backs up 40 from the bottom of the 60-high comments box. This puts the receipt line
        ' level with the lower part of the comments, to the right of the three-quarter mark.
        x = e.MarginBounds.Left : y = y + rectF1.Height : y = y - 40
        w = 3 * e.MarginBounds.Width / 4
        rectF1 = New RectangleF(x, y, w, 20)
        x = x + rectF1.Width
        rectF1 = New RectangleF(x, y, 110, 20)
        e.Graphics.DrawString("Αρ. Απόδειξης: ", Font2, CurrentBrush, rectF1, format1)

        ' t keeps the receipt label's left edge minus 40, because the wider 150 label for the
        ' parent receipt below is drawn from there. Its right-aligned text then ends near the same
        ' column as the 110 label above.
        Dim t As Integer = x - 40
        x = x + rectF1.Width
        rectF1 = New RectangleF(x, y, e.MarginBounds.Width - x + e.MarginBounds.Left, 20)
        format1.Alignment = StringAlignment.Near

        If Not IsNothing(dr) Then e.Graphics.DrawString(dr("ReceiptNo"), Font3, CurrentBrush, rectF1, format1)
        format1.Alignment = StringAlignment.Far

        ' The parent receipt rows print only when the first Settings row has a true ParentReceipt.
        ' No rows or a null value leave it False.
        sqref = "SELECT ParentReceipt FROM Settings"
        Dim settings1 As DataTable = Nothing
        settings1 = RunSqlAccessR(sqref, -10, 0)
        Dim ParentsReceipt As Boolean = False
        If settings1.Rows.Count > 0 Then
            If Not IsDBNull(settings1.Rows(0)("ParentReceipt")) Then
                ' The field value is converted to Boolean implicitly here.
                If settings1.Rows(0)("ParentReceipt") Then
                    ParentsReceipt = True
                End If
            End If
        End If

        y = y + 30
        x = t
        rectF1 = New RectangleF(x, y, 150, 20)
        If ParentsReceipt Then e.Graphics.DrawString("Αρ. Απόδειξης (ΕΚΔ.): ", Font2, CurrentBrush, rectF1, format1)

        x = x + rectF1.Width
        rectF1 = New RectangleF(x, y, e.MarginBounds.Width - x + e.MarginBounds.Left, 20)
        format1.Alignment = StringAlignment.Near
        If Not IsNothing(dr) Then If ParentsReceipt Then e.Graphics.DrawString(dr("ExcursionReceiptNo"), Font3, CurrentBrush, rectF1, format1)
        format1.Alignment = StringAlignment.Far

        x = e.MarginBounds.Left : y = y + rectF1.Height : w = e.MarginBounds.Width / 3
        format1.Alignment = StringAlignment.Center
        rectF1 = New RectangleF(x, y, w, 20)
        ' The signature row is split into thirds: parent signature on the left, date in the
        ' middle, registrar on the right. ShowFirstPart is True only when dr exists, so dr is safe
        ' to index here.
        If ShowFirstPart Then If IsDBNull(dr("reReceiptNo")) OrElse dr("reReceiptNo") = "" Then e.Graphics.DrawString("Υπογραφή γονιού / κηδεμόνα", Font2, CurrentBrush, rectF1, format1)

        ' The first statement skips the middle third. The second places the registrar caption in
        ' the right third.
        x = x + rectF1.Width : rectF1 = New RectangleF(x, y, w, 20)
        x = x + rectF1.Width : rectF1 = New RectangleF(x, y, w, 20)
        e.Graphics.DrawString("Υπεύθυνος εγγραφής", Font2, CurrentBrush, rectF1, format1)
        x = e.MarginBounds.Left : y = y + rectF1.Height
        w = e.MarginBounds.Width / 3
        format1.Alignment = StringAlignment.Center
        format1.LineAlignment = StringAlignment.Far
        rectF1 = New RectangleF(x, y, w, 50)
        ' With LineAlignment Far, the dotted line sits on the bottom edge of the 50-high box,
        ' leaving room above for a handwritten signature.
        If ShowFirstPart Then If IsDBNull(dr("reReceiptNo")) OrElse dr("reReceiptNo") = "" Then e.Graphics.DrawString(".................................................",
                                 Font3, CurrentBrush, rectF1, format1)

        x = x + rectF1.Width : rectF1 = New RectangleF(x, y, w, 50)
        ' CDate converts the stored registration date, which is shown as weekday, day, month name
        ' and year in the current culture.
        If Not IsNothing(dr) Then e.Graphics.DrawString("Ημερ.: " & CDate(dr("RegDate")).ToString("ddd, dd MMM yyyy"),
                                                      Font2, CurrentBrush, rectF1, format1)

        x = x + rectF1.Width : rectF1 = New RectangleF(x, y, w, 30)
        ' The dots use a 30-high box and the registrant name a 50-high box, both bottom-aligned.
        ' The name therefore prints about 20 below the dotted line.
        If ShowFirstPart Then e.Graphics.DrawString(".................................................",
                                 Font3, CurrentBrush, rectF1, format1)
        rectF1 = New RectangleF(x, y, w, 50)
        If Not IsNothing(dr) Then e.Graphics.DrawString(dr("Registrant"), Font3, CurrentBrush, rectF1, format1)
        format1.Alignment = StringAlignment.Near
        format1.LineAlignment = StringAlignment.Center
        ' A 5 gap, a 1-high rectangle drawn as a rule, and another 5 gap separate the two parts.
        ' Together they add 11 to y.
        x = e.MarginBounds.Left : y = y + rectF1.Height : rectF1 = New RectangleF(x, y, e.MarginBounds.Width, 5)
        y = y + rectF1.Height : rectF1 = New RectangleF(x, y, e.MarginBounds.Width, 1)
        e.Graphics.DrawRectangle(CurrentPen, rectF1.Left, rectF1.Top, rectF1.Width, rectF1.Height)
        y = y + rectF1.Height : rectF1 = New RectangleF(x, y, e.MarginBounds.Width, 5)
        y = y + rectF1.Height

        ' The second part is active only for the latest row that does carry a re-registration
        ' receipt, which is the opposite case of ShowFirstPart.
        Dim ShowSecondPart As Boolean = LastRecord And Not IsNothing(dr) AndAlso dr("reReceiptNo").ToString() <> ""

        ' When dr exists, the pen is reset to black and the brush is gray unless the second part
        ' is active. When dr is Nothing, the gray brush and pen from the first part stay in use.
        If Not IsNothing(dr) Then
            CurrentBrush = GreekBrush1 : CurrentPen = GreekPen1
            If Not ShowSecondPart Then CurrentBrush = GreekBrush2 : If ShowFirstPart Then CurrentBrush = GreekBrush3
        End If
        rectF1 = New RectangleF(x, y, 375, 20)
        ' This heading and the fields below are filled from the re* columns of the same row.
        e.Graphics.DrawString("Επανεγγραφή Στάσιμου (του ιδίου σχολείου) Σχολικό έτος: ", Font2, CurrentBrush, rectF1, format1)
        x = x + rectF1.Width
        rectF1 = New RectangleF(x, y, e.MarginBounds.Width - x + e.MarginBounds.Left, 20)
        If Not IsNothing(dr) Then
            If Not IsDBNull(dr("reSchoolYear")) Then e.Graphics.DrawString(dr("reSchoolYear"), Font3, CurrentBrush, rectF1, format1)
        End If
        format1.Alignment = StringAlignment.Far
        x = e.MarginBounds.Left
        w = 3 * e.MarginBounds.Width / 4
        rectF1 = New RectangleF(x, y, w, 20)
        x = x + rectF1.Width
        rectF1 = New RectangleF(x, y, 110, 20)
        e.Graphics.DrawString("Αρ. Απόδειξης: ", Font2, CurrentBrush, rectF1, format1)
        x = x + rectF1.Width
        rectF1 = New RectangleF(x, y, e.MarginBounds.Width - x + e.MarginBounds.Left, 20)
        format1.Alignment = StringAlignment.Near
        If Not IsNothing(dr) Then e.Graphics.DrawString(dr("reReceiptNo").ToString(), Font3, CurrentBrush, rectF1, format1)
        format1.Alignment = StringAlignment.Far
        y = y + rectF1.Height : x = e.MarginBounds.Left

        w = 3 * e.MarginBounds.Width / 4
        rectF1 = New RectangleF(x, y, w, 20)
        x = x + rectF1.Width
        ' The label box starts 40 left of the three-quarter mark and is 150 wide. The value then
        ' starts at x + 110, the same column as the first receipt value above.
        rectF1 = New RectangleF(x - 40, y, 150, 20)
        If ParentsReceipt Then e.Graphics.DrawString("Αρ. Απόδειξης (ΕΚΔ.): ", Font2, CurrentBrush, rectF1, format1)
        x = x + (rectF1.Width - 40)
        rectF1 = New RectangleF(x, y, e.MarginBounds.Width - x + e.MarginBounds.Left, 20)
        format1.Alignment = StringAlignment.Near
        If Not IsNothing(dr) Then If ParentsReceipt Then e.Graphics.DrawString(dr("ExcursionreReceiptNo").ToString(), Font3, CurrentBrush, rectF1, format1)
        format1.Alignment = StringAlignment.Far

        x = e.MarginBounds.Left
        format1.Alignment = StringAlignment.Near
        rectF1 = New RectangleF(x, y, 55, 20)
        e.Graphics.DrawString("Τμήμα: ", Font2, CurrentBrush, rectF1, format1)
        x = x + rectF1.Width
        rectF1 = New RectangleF(x, y, e.MarginBounds.Width - x + e.MarginBounds.Left, 20)
        ' reSegment is drawn only when not null, because it is passed to DrawString directly and
        ' not through ToString.
        If Not IsNothing(dr) Then If Not IsDBNull(dr("reSegment")) Then e.Graphics.DrawString(dr("reSegment"), Font3, CurrentBrush, rectF1, format1)
        x = e.MarginBounds.Left : y = y + rectF1.Height : w = e.MarginBounds.Width / 3
        format1.Alignment = StringAlignment.Center
        rectF1 = New RectangleF(x, y, w, 20)
        If ShowSecondPart Then e.Graphics.DrawString("Υπογραφή γονιού / κηδεμόνα", Font2, CurrentBrush, rectF1, format1)

        x = x + rectF1.Width : rectF1 = New RectangleF(x, y, w, 20)
        x = x + rectF1.Width : rectF1 = New RectangleF(x, y, w, 20)
        e.Graphics.DrawString("Υπεύθυνος εγγραφής", Font2, CurrentBrush, rectF1, format1)
        x = e.MarginBounds.Left : y = y + rectF1.Height
        w = e.MarginBounds.Width / 3
        format1.Alignment = StringAlignment.Center
        format1.LineAlignment = StringAlignment.Far
        rectF1 = New RectangleF(x, y, w, 50)
        If ShowSecondPart Then e.Graphics.DrawString(".................................................",
                                 Font3, CurrentBrush, rectF1, format1)

        x = x + rectF1.Width : rectF1 = New RectangleF(x, y, w, 50)
        If Not IsNothing(dr) Then
            ' A re-registration date of 1900/01/01 is handled like a null. Only the "Ημερ.: "
            ' caption is printed for it.
            If Not IsDBNull(dr("reRegDate")) AndAlso CType(dr("reRegDate"), Date).ToString("yyyy/MM/dd") <> "1900/01/01" Then
                e.Graphics.DrawString("Ημερ.: " & CType(dr("reRegDate"), Date).ToString("ddd, dd MMM yyyy"), Font2, CurrentBrush, rectF1, format1)
            Else
                e.Graphics.DrawString("Ημερ.: ", Font2, CurrentBrush, rectF1, format1)
            End If
        End If
        x = x + rectF1.Width : rectF1 = New RectangleF(x, y, w, 30)
        ' Unlike the first part, the registrar's dotted line here is drawn whatever the value of
        ' ShowSecondPart.
        e.Graphics.DrawString(".................................................",
                                 Font3, CurrentBrush, rectF1, format1)
        rectF1 = New RectangleF(x, y, w, 50)
        If Not IsNothing(dr) Then
            If Not IsDBNull(dr("reRegistrant")) Then e.Graphics.DrawString(dr("reRegistrant"), Font3, CurrentBrush, rectF1, format1)
        End If
        format1.Alignment = StringAlignment.Near
        format1.LineAlignment = StringAlignment.Center
        x = e.MarginBounds.Left : y = y + rectF1.Height : rectF1 = New RectangleF(x, y, e.MarginBounds.Width, 5)
        y = y + rectF1.Height : rectF1 = New RectangleF(x, y, e.MarginBounds.Width, 1)
        e.Graphics.DrawRectangle(CurrentPen, rectF1.Left, rectF1.Top, rectF1.Width, rectF1.Height)
        ' A double rule (line, 3 gap, line, 5 gap) closes the whole block and marks it off from
        ' the next one.
        y = y + rectF1.Height : rectF1 = New RectangleF(x, y, e.MarginBounds.Width, 3)
        y = y + rectF1.Height : rectF1 = New RectangleF(x, y, e.MarginBounds.Width, 1)
        e.Graphics.DrawRectangle(CurrentPen, rectF1.Left, rectF1.Top, rectF1.Width, rectF1.Height)
        y = y + rectF1.Height : rectF1 = New RectangleF(x, y, e.MarginBounds.Width, 5)
        y = y + rectF1.Height

        ' Only the locally created format and fonts are handed over. The brushes and pens are the
        ' shared stock Brushes and Pens instances.
        DisposeAll(format1, Font1, Font2, Font3)

    End Sub

    ''' <summary>
    ''' Shows the totals dialog modally and then opens the student it picked. A _StudentID of -1
    ''' after the dialog ends the handler without loading anything.
    ''' </summary>
    Private Sub MnuSettings_Totals_Click(sender As Object, e As EventArgs) Handles mnuSettings_Totals.Click

        Me.Cursor = Cursors.WaitCursor

        Dim frm1 As New frmRegistration_Totals
        frm1.ShowDialog()
        _StudentID = frm1._StudentID
        frm1.Dispose()

        Me.Cursor = Cursors.Default

        If _StudentID = -1 Then Exit Sub

        ' The chosen ID is kept in a local across MnuFileNew_Click and written back afterward.
        ' LoadStudent therefore reads it whatever that call does to the field.
        Dim StudentID As Integer = _StudentID
        MnuFileNew_Click(Nothing, Nothing)
        _StudentID = StudentID
        LoadStudent()

    End Sub

    Private Sub CmbSex_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSex.SelectedIndexChanged

        ' Each change of the sex selection cleans the form's inputs and then reloads the
        ' autocomplete lists.
        Call RemoveInvalidCharacters(Me)
        Call LoadAutoComplete()

    End Sub

    ''' <summary>
    ''' One handler serves the student, mother and father e-mail boxes, and reaches the box
    ''' late-bound through sender. prevemaillength is one shared counter for all three, so switching
    ''' boxes compares against the length last seen in any of them.
    ''' </summary>
    Private Sub TxtStEmail_TextChanged(sender As Object, e As EventArgs) Handles txtStEmail.TextChanged, txtM_Email.TextChanged, txtF_Email.TextChanged

        Call RemoveInvalidCharacters(Me)

        Dim currentemaillength As Integer = sender.text.length

        ' Suggestions are built only while the text grows, so deleting back over the "@" does not
        ' rebuild the list.
        Dim FromEmailsList As Boolean = currentemaillength > prevemaillength
        prevemaillength = currentemaillength

        Dim splitters As String = "@"
        Dim myquery As String, DT1 As DataTable

        Dim first As String = sender.Text
        Dim firstpostion As Integer = InStr(first, splitters)

        If (firstpostion > 0 And FromEmailsList = True) Then

            ' For "maria@", firstpostion is 6 and splitters becomes Right(first, 1) = "@", while
            ' first becomes "maria". Only when "@" is the last character does splitters have
            ' length 1 and the query run.
            splitters = Strings.Right(first, first.Length - firstpostion + 1)
            first = Strings.Left(first, firstpostion - 1)

            If splitters.Length = 1 Then
                myquery = "SELECT Distinct '" & first.Replace("'", "''") & "' + RIGHT(stEmail,LEN(stEmail)-CHARINDEX('" & splitters & "',stEmail,0)+1) AS Email " &
                      "FROM tblRegistration_Students WHERE stEmail is not null AND CHARINDEX('" & splitters & "',stEmail,0)>0 " &
                      "UNION Select Distinct '" & first.Replace("'", "''") & "' + RIGHT(F_Email,LEN(F_Email)-CHARINDEX('" & splitters & "',F_Email,0)+1) AS Email " &
                      "FROM tblRegistration_Students WHERE F_Email is not null AND CHARINDEX('" & splitters & "',F_Email,0)>0 " &
                      "UNION Select Distinct '" & first.Replace("'", "''") & "' + RIGHT(M_Email,LEN(M_Email)-CHARINDEX('" & splitters & "',M_Email,0)+1) AS Email " &
                      "FROM tblRegistration_Students WHERE M_Email is not null AND CHARINDEX('" & splitters & "',M_Email,0)>0 "

                DT1 = RunSqlAccessR(myquery, -10, 0)

                ' The box's custom autocomplete source is replaced by the new suggestions and
                ' switched to Suggest mode.
                sender.AutoCompleteCustomSource.Clear()
                sender.AutoCompleteMode = AutoCompleteMode.Suggest
                sender.AutoCompleteSource = AutoCompleteSource.CustomSource
                sender.AutoCompleteCustomSource.AddRange(DT1.Rows.Cast(Of DataRow).Select(Function(row) CStr(row("Email"))).ToArray)
            End If
        End If

        ' With no "@" in the text, the old suggestions are dropped.
        If (firstpostion = 0) Then
            sender.AutoCompleteCustomSource.Clear()
        End If

        ' Puts the caret back at the end of the text after the handler runs.
        sender.Select(sender.Text.Length, 0)

    End Sub

    ''' <summary>
    ''' The toolbar buttons call the same FileNew, FileOpen and FileSave routines as the rest of the
    ''' form.
    ''' </summary>
    Private Sub ToolStripFile_New_Click(sender As Object, e As EventArgs) Handles ToolStripFile_New.Click

        FileNew()

    End Sub

    Private Sub ToolStripFile_Open_Click(sender As Object, e As EventArgs) Handles ToolStripFile_Open.Click

        FileOpen()

    End Sub

    Private Sub ToolStripFile_Save_Click(sender As Object, e As EventArgs) Handles ToolStripFile_Save.Click

        FileSave()

    End Sub

End Class
