' Prints a class-entry permit for the students in the dgvStudents_In grid, one student per page,
' after checking that the permit record is saved. PrintPermitPrint_In builds a portrait A4
' PrintDocument and either prints it or shows a preview. The PrintPage handler then draws each
' page. Pages are tracked through the form-level LastRec, which the BeginPrint handler resets so
' that every print or preview run starts again at the first grid row. Each page addresses the
' teacher whom the timetable places with the student at the arrival time. It can repeat the whole
' permit in the lower half of the page, depending on a Settings flag. Two event handlers refresh
' the form when the date pickers change, and reset it when the tab pages change.
Imports Microsoft
Imports System.Data.OleDb
Imports System.Management


Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Partial Public Class FrmExcusePermit
    Inherits System.Windows.Forms.Form

#Region "Public variables"


#End Region


    Private Sub PrintPermit_In()

        ' Printing needs a record that has been stored (an ID other than -1) and has no unsaved
        ' edits, because the page handler reads the reason back from the database by this ID. With
        ' And rather than AndAlso, both conditions are always evaluated.
        If tblExcusePermitID <> -1 And Not is_Dirty Then
            PrintPermitPrint_In()
        Else
            ' Tells the user that the record is not saved and cannot be printed; nothing is sent
            ' to the printer.
            MessageBox.Show("Η εγγραφή δεν είναι αποθηκευμένη και δεν μπορεί να εκτυπωθεί.", "Ακύρωση Εκτύπωσης", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End If

    End Sub

    ''' <summary>
    ''' Sets up a fresh PrintDocument on each call, so the handlers below are attached only to this
    ''' run's document and not added to an earlier one.
    ''' </summary>
    Private Sub PrintPermitPrint_In()

        ' Resets the paging counters before the dialog, so the first PrintPage call begins at grid
        ' row 0.
        PageNo = 1
        LastRec = 0

        Dim pDoc As New PrintDocument
        AddHandler pDoc.PrintPage, AddressOf PrintDocument2_In_PrintPage
        ' BeginPrint fires at the start of every print run, including each preview render and a
        ' print started from the preview window. Without this reset, LastRec would still point at
        ' the last student from the earlier run, and the next run would start there instead of at
        ' the first student.
        AddHandler pDoc.BeginPrint, Sub(s As Object, ev As PrintEventArgs)
                                               PageNo = 1
                                               LastRec = 0
                                           End Sub

        Dim PrintDialog1 As New PrintDialog
        Dim result As DialogResult
        '-----------------
        pDoc.DefaultPageSettings.Landscape = False        'Orismos prosanatolismou se Portrait
        '-----------------
        For IndexRecord As Integer = 0 To pDoc.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1                        ' - 1 because external Loop starts from 0
            ' Uses the first paper size of kind A4 that the printer reports; if it reports none,
            ' the printer's default size is left in place.
            If Not (pDoc.DefaultPageSettings.PrinterSettings.PaperSizes(IndexRecord).Kind = PaperKind.A4) Then
                Continue For
            Else
                pDoc.DefaultPageSettings.PaperSize = pDoc.DefaultPageSettings.PrinterSettings.PaperSizes(IndexRecord)
                Exit For
            End If
        Next
        '-----------------
        pDoc.DefaultPageSettings.Margins.Left = 50
        ' Together with Left, each margin is 50 hundredths of an inch. The MarginBounds that the
        ' page handler reads are derived from these values.
        pDoc.DefaultPageSettings.Margins.Right = 50
        pDoc.DefaultPageSettings.Margins.Top = 50
        pDoc.DefaultPageSettings.Margins.Bottom = 50
        PrintDialog1.Document = pDoc
        ' The dialog can switch to a different printer, whose PaperSizes list is different from
        ' the one searched above.
        result = PrintDialog1.ShowDialog()
        If result = DialogResult.OK Then
            '-----------------
            For IndexRecord As Integer = 0 To pDoc.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1                        ' - 1 because external Loop starts from 0
                If Not (pDoc.DefaultPageSettings.PrinterSettings.PaperSizes(IndexRecord).Kind = PaperKind.A4) Then
                    Continue For
                Else
                    pDoc.DefaultPageSettings.PaperSize = pDoc.DefaultPageSettings.PrinterSettings.PaperSizes(IndexRecord)
                    Exit For
                End If
            Next
            '-----------------
            pDoc.Print()
        Else
            ' Any dialog result other than OK opens an on-screen preview of the same document
            ' instead of printing.
            Dim PPV As New PrintPreviewDialog
            PPV.Document = pDoc
            PPV.ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' Runs once per page and draws the permit for a single grid row. Before returning, it sets
    ''' HasMorePages when further rows remain. All fonts and the StringFormat are created on each
    ''' call and released through DisposeAll at both exits.
    ''' </summary>
    Private Sub PrintDocument2_In_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim strSQL As String
        Dim dtprintin As DataTable
        Dim iCol As Integer
        Dim myfont As String = "Arial"
        Dim fontstyle1 As FontStyle = FontStyle.Regular
        Dim fontstyle2 As FontStyle = FontStyle.Bold
        Dim fontstyle3 As FontStyle = FontStyle.Bold Or FontStyle.Underline
        ' Drawing starts at the top-left corner of the margin area. FirstYPos moves down by one
        ' row height after each line that is drawn.
        Dim FirstYPos As Single = e.MarginBounds.Top
        Dim myXPos As Single = e.MarginBounds.Left
        Dim myBoldfontsize As Integer = 12
        Dim myfontsize As Integer = 12
        Dim myYIndex As Single = 0
        Dim fnt_12_Bold As New Font(myfont, myBoldfontsize, fontstyle2)
        Dim fnt_18_Default As New Font("Arial", 18, FontStyle.Regular)
        Dim fnt_18_Bold As New Font("Arial", 18, FontStyle.Bold)
        Dim fnt_18_BoldUnder As New Font("Arial", 18, FontStyle.Bold Or FontStyle.Underline)
        Dim fnt_12_Bold_1 As New Font("Arial", 12, FontStyle.Bold)
        Dim fnt_12_BoldUnder_1 As New Font("Arial", 12, FontStyle.Bold Or FontStyle.Underline)
        Dim fnt_12_Default_1 As New Font("Arial", 12, FontStyle.Regular)
        Dim fnt_14_Default_1 As New Font("Arial", 14, FontStyle.Regular)
        Dim fnt_14_Bold_1 As New Font("Arial", 14, FontStyle.Bold)
        Dim fnt_10_Default_1 As New Font("Arial", 10, FontStyle.Regular)
        Dim fnt_10_Bold_1 As New Font("Arial", 10, FontStyle.Bold)
        Dim fnt_10_BoldItalic_1 As New Font("Arial", 10, FontStyle.Italic Or FontStyle.Bold)
        Dim fnt_22_BoldUnder As New Font(myfont, myBoldfontsize + 10, fontstyle3)
        Dim fnt_12_BoldUnder As New Font(myfont, myBoldfontsize, fontstyle3)
        Dim fnt_12_Default As New Font(myfont, myfontsize, fontstyle1)
        Dim fnt_9_Default As New Font(myfont, myfontsize - 3, fontstyle1)
        Dim Mybrush As System.Drawing.Brush
        Mybrush = Brushes.Black
        Dim myrect As RectangleF
        Dim Scalenumber As Integer = 1
        ' LineLimit shows only whole lines that fit the rectangle's height, and EllipsisCharacter
        ' ends cut text with an ellipsis. Centre line alignment places single-line text vertically
        ' in the middle of each 22-unit-high row.
        Dim myStringFormat As StringFormat = New StringFormat(StringFormatFlags.LineLimit)
        myStringFormat.Trimming = StringTrimming.EllipsisCharacter
        myStringFormat.LineAlignment = StringAlignment.Center
        ' The printable width is split into 48 columns, and every box below is sized in whole
        ' columns. Example: an A4 page 827 units wide, less margins of 50 and 50, gives 727.
        ' Dividing 727 by 48 gives 15.15, which is stored as 15, so a full row is 720 units wide.
        Dim unitWidth As Integer = e.MarginBounds.Width / 48


        strSQL = "SELECT SchoolName, SchoolYear FROM Settings"
        dtprintin = MyModule.RunSqlAccessR(strSQL, -10, 0)
        ' Without a Settings row, neither the header nor the notes can be filled in. The handler
        ' shows a message and returns without setting HasMorePages, so the print job ends with
        ' this page left blank.
        If dtprintin.Rows.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", vbInformation, "Όνομα Σχολείου και Σχολική χρονιά")
            DisposeAll(fnt_12_Bold, fnt_18_Default, fnt_18_Bold, fnt_18_BoldUnder, fnt_12_Bold_1, fnt_12_BoldUnder_1, fnt_12_Default_1, fnt_14_Default_1, fnt_14_Bold_1, fnt_10_Default_1, fnt_10_Bold_1, fnt_10_BoldItalic_1, fnt_22_BoldUnder, fnt_12_BoldUnder, fnt_12_Default, fnt_9_Default, myStringFormat)
            Exit Sub
        End If
        Dim Status As Integer

        ' Chooses the title printed under the second signature line from the value returned by
        ' UserPrivilages. Any value outside 0 to 5 keeps the default title set on the next line.
        Status = UserPrivilages()
        Dim UserfullName As String = "Ο/Η Βοηθός Διευθυντής/τρια"
        Select Case Status
            Case 0
                UserfullName = "Ο/Η Βοηθός Διευθυντής/τρια"
            Case 1
                UserfullName = "Ο/Η Καθηγητής/τρια"
            Case 2
                UserfullName = "Ο/Η Διευθυντής/τρια"
            Case 3
                UserfullName = "Ο/Η Βοηθός Διευθυντής/τρια Α"
            Case 4
                UserfullName = "Ο/Η Βοηθός Διευθυντής/τρια"
            Case 5
                UserfullName = "Ο/Η Καθηγητής/τρια"
        End Select

        ' iCol counts grid rows from 0. Rows whose index is below LastRec were printed on earlier
        ' pages and are skipped by the Else branch. The first row whose index is at least LastRec
        ' is drawn, and then the loop exits or ends.
        For Each dgvData As DataGridViewRow In dgvStudents_In.Rows
            If LastRec <= iCol Then
                Dim Period_In As Integer
                Dim StudentID_In As Integer

                Dim StudSchedule_In As List(Of Object)

                Dim stClass_Inas As List(Of Object)

                myStringFormat.Alignment = StringAlignment.Near

                ' The header splits the row into 32 columns for the school name on the left and 16
                ' columns for the school year, which is right-aligned. Adding the height twice
                ' leaves one empty row below the header.
                myrect = New RectangleF(myXPos, FirstYPos, 32 * unitWidth, 22)
                e.Graphics.DrawString("ΣΧΟΛΕΙΟ: " & dtprintin.Rows(0).Item("SchoolName"), fnt_10_Default_1, Brushes.Black, myrect, myStringFormat)
                myXPos += myrect.Width
                myStringFormat.Alignment = StringAlignment.Far
                myrect = New RectangleF(myXPos, FirstYPos, 16 * unitWidth, 22)
                e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & dtprintin.Rows(0).Item("SchoolYear"), fnt_10_Default_1, Brushes.Black, myrect, myStringFormat)
                FirstYPos += myrect.Height
                FirstYPos += myrect.Height
                myXPos = e.MarginBounds.Left

                myStringFormat.Alignment = StringAlignment.Center
                myrect = New RectangleF(myXPos, FirstYPos, 48 * unitWidth, 22)
                e.Graphics.DrawString("ΑΔΕΙΑ ΕΙΣΟΔΟΥ ΣΤΗΝ ΤΑΞΗ", fnt_12_BoldUnder_1, Brushes.Black, myrect, myStringFormat)
                FirstYPos += myrect.Height


                ' Finds the teaching period for the arrival time. If CalcPeriod returns 0 for that
                ' time, it is asked again with the time 30 minutes later, so that the lookup can
                ' still resolve to a period that starts soon after.
                Period_In = CalcPeriod(dtpLeaveDateTime_Time_In.Value)
                If Period_In = 0 Then
                    Period_In = CalcPeriod(dtpLeaveDateTime_Time_In.Value.AddMinutes(+30))
                End If

                Dim ΗμέραΤρέχουσαΗμερομηνία_In As String

                ΗμέραΤρέχουσαΗμερομηνία_In = GetDayNameByDate(dtpLeaveDateTime_Date_In.Value)


                ' Matches the grid's AM_In cell against AM as text. Item(0) needs at least
                ' one matching student.
                StudentID_In = (From st In Students_
                    Where st("AM").ToString = dgvData.Cells("AM_In").Value
                    Select st("StudentID")).ToList().Item(0)
                ' Builds the set of timetable group codes that apply to the student. It combines
                ' the student's own Class with every Choice stored for that StudentID, and Union
                ' drops duplicates.
                stClass_Inas = (From st In Students_
               Where st("AM").ToString = dgvData.Cells("AM_In").Value
               Select st("Class")).Union(From sc In StudentChoices_
                    Where sc("StudentID") = StudentID_In _
                    Select sc("Choice")).ToList

                ' Collects the teachers whose timetable entry has the same day name, the same
                ' period and a TmSynd value in the student's group set. Day and period are
                ' compared as text, so period 3 matches the stored value "3".
                StudSchedule_In = (From tt In TimeTable_
                Where tt("Day").ToString = ΗμέραΤρέχουσαΗμερομηνία_In AndAlso tt("Period").ToString = CStr(Period_In) AndAlso stClass_Inas.Contains(tt("TmSynd"))
                Select tt("TeacherName")).ToList


                Dim strSQLexc_In As String
                Dim dtprintexc_In As DataTable
                ' The query depends only on tblExcusePermitID and not on the grid row. Every
                ' student's page therefore shows the reason from this one saved record.
                strSQLexc_In = "SELECT StudentID, AM, Reason, LeaveDateTime, TeacherName, CurrentDateTime, GroupID, Justified FROM tblExcusePermit_In WHERE tblExcusePermit_InID=" & CStr(tblExcusePermitID)
                dtprintexc_In = MyModule.RunSqlAccessR(strSQLexc_In, -10, 0)

                Dim Reason_In As String
                ' Rows(0) relies on the record existing, which PrintPermit_In checks through the
                ' ID before printing starts.
                Reason_In = dtprintexc_In.Rows(0).Item("Reason").ToString

                myStringFormat.Alignment = StringAlignment.Near

                myrect = New RectangleF(myXPos, FirstYPos, 48 * unitWidth, 22)
                ' Uses the first matching teacher when there are several. When none match, it
                ' prints a blank line so the name can be written in by hand.
                e.Graphics.DrawString("Προς: " & If(StudSchedule_In.Count = 0, "__________________________________________________________________", StudSchedule_In(0)), fnt_10_Default_1, Brushes.Black, myrect, myStringFormat)


                myXPos += myrect.Width
                FirstYPos += myrect.Height

                myXPos = e.MarginBounds.Left
                myrect = New RectangleF(myXPos, FirstYPos, 48 * unitWidth, 22)
                ' The student is identified by the grid's AM, last name and first name cells.
                ' These are joined with spaces in that order.
                e.Graphics.DrawString("Σας παρακαλούμε να δεχτείτε στην τάξη σας τον/την μαθητή/τρια: " & dgvData.Cells("AM_In").Value & " " & dgvData.Cells("LastName_In").Value & " " & dgvData.Cells("FirstName_In").Value, fnt_10_Default_1, Brushes.Black, myrect, myStringFormat)
                myXPos = e.MarginBounds.Left
                FirstYPos += myrect.Height
                myXPos = e.MarginBounds.Left
                myrect = New RectangleF(myXPos, FirstYPos, 48 * unitWidth, 22)
                e.Graphics.DrawString("ΤΑΞΗ - ΤΜΗΜΑ: " & dgvData.Cells("stClass_In").Value, fnt_10_Default_1, Brushes.Black, myrect, myStringFormat)
                myXPos = e.MarginBounds.Left
                FirstYPos += myrect.Height

                myXPos = e.MarginBounds.Left
                myrect = New RectangleF(myXPos, FirstYPos, 48 * unitWidth, 22)
                e.Graphics.DrawString("Λόγος Καθυστέρησης: ", fnt_10_Default_1, Brushes.Black, myrect, myStringFormat)
                myXPos = e.MarginBounds.Left
                FirstYPos += myrect.Height


                ' The reason gets a box three rows high (66 units), indented by 50 and aligned to
                ' the top, so that long text wraps downward. Text beyond three lines is cut with
                ' an ellipsis. The vertical alignment is set back to centre right after.
                myStringFormat.LineAlignment = StringAlignment.Near
                myXPos = e.MarginBounds.Left + 50
                myrect = New RectangleF(myXPos, FirstYPos, 48 * unitWidth, 66)
                e.Graphics.DrawString(Reason_In, fnt_10_Default_1, Brushes.Black, myrect, myStringFormat)
                myXPos = e.MarginBounds.Left

                FirstYPos += myrect.Height

                myStringFormat.LineAlignment = StringAlignment.Center

                myrect = New RectangleF(myXPos, FirstYPos, 48 * unitWidth, 22)
                ' The justification shown is the current text of cbJustify_In on the form, not the
                ' Justified column read from the database.
                e.Graphics.DrawString("Η καθυστέρηση του/της χαρακτηρίζεται ως: " & cbJustify_In.Text, fnt_10_Default_1, Brushes.Black, myrect, myStringFormat)

                myXPos = e.MarginBounds.Left
                FirstYPos += myrect.Height

                myXPos = e.MarginBounds.Left
                ' Date and time share a single row. The date takes 18 columns, a 12-column gap is
                ' skipped by advancing X without drawing anything, and the time takes the final 18
                ' columns starting at column 30.
                myrect = New RectangleF(myXPos, FirstYPos, 18 * unitWidth, 22)
                e.Graphics.DrawString("Ημερομηνία: " & dtpLeaveDateTime_Date_In.Value.ToString("dd/MM/yyyy"), fnt_10_Default_1, Brushes.Black, myrect, myStringFormat)
                myXPos += myrect.Width
                myrect = New RectangleF(myXPos, FirstYPos, 12 * unitWidth, 22)
                myXPos += myrect.Width
                myrect = New RectangleF(myXPos, FirstYPos, 18 * unitWidth, 22)
                e.Graphics.DrawString("Ώρα: " & dtpLeaveDateTime_Time_In.Value.ToString("HH:mm"), fnt_10_Default_1, Brushes.Black, myrect, myStringFormat)
                FirstYPos += myrect.Height
                FirstYPos += myrect.Height


                myXPos = e.MarginBounds.Left
                myStringFormat.Alignment = StringAlignment.Center
                ' Two 24-column halves hold the signature captions: the teacher on the left and
                ' the printing user's title on the right. Underscore lines for signing follow
                ' after one empty row.
                myrect = New RectangleF(myXPos, FirstYPos, 24 * unitWidth, 22)
                e.Graphics.DrawString("Ο/Η Καθηγητής/τρια", fnt_12_Default_1, Brushes.Black, myrect, myStringFormat)
                myXPos += myrect.Width
                myrect = New RectangleF(myXPos, FirstYPos, 24 * unitWidth, 22)
                e.Graphics.DrawString(UserfullName, fnt_12_Default_1, Brushes.Black, myrect, myStringFormat)
                FirstYPos += myrect.Height
                FirstYPos += myrect.Height
                myXPos = e.MarginBounds.Left
                myStringFormat.Alignment = StringAlignment.Center
                myrect = New RectangleF(myXPos, FirstYPos, 24 * unitWidth, 22)
                e.Graphics.DrawString("____________________________", fnt_12_Default_1, Brushes.Black, myrect, myStringFormat)
                myXPos += myrect.Width
                myrect = New RectangleF(myXPos, FirstYPos, 24 * unitWidth, 22)
                e.Graphics.DrawString("____________________________", fnt_12_Default_1, Brushes.Black, myrect, myStringFormat)


                Dim strSQL_Settings_In As String
                Dim dtSettings_In As DataTable
                strSQL_Settings_In = "SELECT ExcusePermit_In_Note FROM Settings"
                ' Rows(0) exists because the same Settings table already returned a row at the
                ' start of this handler.
                dtSettings_In = MyModule.RunSqlAccessR(strSQL_Settings_In, -10, 0)
                If Not IsDBNull(dtSettings_In.Rows(0).Item("ExcusePermit_In_Note")) Then
                    ' The note block is printed only when the setting is neither null nor empty.
                    ' It consists of a bold label in 6 columns and the note text in the other 42
                    ' columns, in a box two rows high.
                    If Not dtSettings_In.Rows(0).Item("ExcusePermit_In_Note") = "" Then
                        myStringFormat.Alignment = StringAlignment.Near
                        myXPos = e.MarginBounds.Left
                        FirstYPos += myrect.Height
                        myrect = New RectangleF(myXPos, FirstYPos, 6 * unitWidth, 22)
                        e.Graphics.DrawString("ΣΗΜΕΙΩΣΗ:", fnt_10_Bold_1, Brushes.Black, myrect, myStringFormat)
                        myXPos += myrect.Width
                        myrect = New RectangleF(myXPos, FirstYPos, 42 * unitWidth, 44)
                        e.Graphics.DrawString(CStr(dtSettings_In.Rows(0).Item("ExcusePermit_In_Note")), fnt_10_Default_1, Brushes.Black, myrect, myStringFormat)
                        FirstYPos = FirstYPos + 11

                    End If

                End If
                Dim strSQL_OneCopyINONLY_Info As String
                Dim dtOneCopyINONLY_Info As DataTable
                Dim blnSettingOneCopyINONLY_Info As Boolean

                strSQL_OneCopyINONLY_Info = "SELECT ExcusePermitINonly1Copy FROM Settings"
                ' The one-copy flag counts as False when Settings returns no row or the value is
                ' null, and in those cases a second copy is printed.
                dtOneCopyINONLY_Info = MyModule.RunSqlAccessR(strSQL_OneCopyINONLY_Info, -10, 0)
                blnSettingOneCopyINONLY_Info = False
                If dtOneCopyINONLY_Info.Rows.Count > 0 Then
                    If Not IsDBNull(dtOneCopyINONLY_Info.Rows(0).Item("ExcusePermitINonly1Copy")) Then
                        blnSettingOneCopyINONLY_Info = dtOneCopyINONLY_Info.Rows(0).Item("ExcusePermitINonly1Copy")
                    Else
                        blnSettingOneCopyINONLY_Info = False
                    End If
                End If

                If blnSettingOneCopyINONLY_Info = False Then

                    myXPos = e.MarginBounds.Left
                    ' The second copy starts at the vertical midpoint of the margin area. Example:
                    ' A4 height 1169 minus 100 of margins gives 1069; half of that is 534.5, plus
                    ' the top margin of 50, puts the second copy at Y 584.5.
                    FirstYPos = e.MarginBounds.Height / 2 + e.MarginBounds.Top


                    myStringFormat.Alignment = StringAlignment.Near
                    ' Print School Name and year
                    myrect = New RectangleF(myXPos, FirstYPos, 32 * unitWidth, 22)
                    e.Graphics.DrawString("ΣΧΟΛΕΙΟ: " & dtprintin.Rows(0).Item("SchoolName"), fnt_10_Default_1, Brushes.Black, myrect, myStringFormat)
                    myXPos += myrect.Width
                    myStringFormat.Alignment = StringAlignment.Far
                    myrect = New RectangleF(myXPos, FirstYPos, 16 * unitWidth, 22)
                    e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & dtprintin.Rows(0).Item("SchoolYear"), fnt_10_Default_1, Brushes.Black, myrect, myStringFormat)
                    FirstYPos += myrect.Height
                    FirstYPos += myrect.Height
                    myXPos = e.MarginBounds.Left

                    myStringFormat.Alignment = StringAlignment.Center
                    myrect = New RectangleF(myXPos, FirstYPos, 48 * unitWidth, 22)
                    e.Graphics.DrawString("ΑΔΕΙΑ ΕΙΣΟΔΟΥ ΣΤΗΝ ΤΑΞΗ", fnt_12_BoldUnder_1, Brushes.Black, myrect, myStringFormat)
                    FirstYPos += myrect.Height

                    myStringFormat.Alignment = StringAlignment.Near
                    myrect = New RectangleF(myXPos, FirstYPos, 48 * unitWidth, 22)
                    e.Graphics.DrawString("Προς: " & If(StudSchedule_In.Count = 0, "__________________________________________________________________", StudSchedule_In(0)), fnt_10_Default_1, Brushes.Black, myrect, myStringFormat)

                    myXPos += myrect.Width
                    FirstYPos += myrect.Height

                    myXPos = e.MarginBounds.Left
                    myrect = New RectangleF(myXPos, FirstYPos, 48 * unitWidth, 22)
                    e.Graphics.DrawString("Σας παρακαλούμε να δεχτείτε στην τάξη σας τον/την μαθητή/τρια: " & dgvData.Cells("AM_In").Value & " " & dgvData.Cells("LastName_In").Value & " " & dgvData.Cells("FirstName_In").Value, fnt_10_Default_1, Brushes.Black, myrect, myStringFormat)

                    myXPos = e.MarginBounds.Left
                    FirstYPos += myrect.Height
                    myXPos = e.MarginBounds.Left
                    myrect = New RectangleF(myXPos, FirstYPos, 48 * unitWidth, 22)
                    e.Graphics.DrawString("ΤΑΞΗ - ΤΜΗΜΑ: " & dgvData.Cells("stClass_In").Value, fnt_10_Default_1, Brushes.Black, myrect, myStringFormat)
                    myXPos = e.MarginBounds.Left
                    FirstYPos += myrect.Height

                    myXPos = e.MarginBounds.Left
                    myrect = New RectangleF(myXPos, FirstYPos, 48 * unitWidth, 22)
                    e.Graphics.DrawString("Λόγος Καθυστέρησης: ", fnt_10_Default_1, Brushes.Black, myrect, myStringFormat)
                    myXPos = e.MarginBounds.Left
                    FirstYPos += myrect.Height
                    myStringFormat.LineAlignment = StringAlignment.Near
                    myXPos = e.MarginBounds.Left + 50
                    myrect = New RectangleF(myXPos, FirstYPos, 48 * unitWidth, 66)
                    e.Graphics.DrawString(Reason_In, fnt_10_Default_1, Brushes.Black, myrect, myStringFormat)
                    myXPos = e.MarginBounds.Left

                    FirstYPos += myrect.Height

                    myStringFormat.LineAlignment = StringAlignment.Center

                    myrect = New RectangleF(myXPos, FirstYPos, 48 * unitWidth, 22)
                    e.Graphics.DrawString("Η καθυστέρηση του/της χαρακτηρίζεται ως: " & cbJustify_In.Text, fnt_10_Default_1, Brushes.Black, myrect, myStringFormat)

                    myXPos = e.MarginBounds.Left
                    FirstYPos += myrect.Height

                    myXPos = e.MarginBounds.Left
                    myrect = New RectangleF(myXPos, FirstYPos, 18 * unitWidth, 22)
                    e.Graphics.DrawString("Ημερομηνία: " & dtpLeaveDateTime_Date_In.Value.ToString("dd/MM/yyyy"), fnt_10_Default_1, Brushes.Black, myrect, myStringFormat)
                    myXPos += myrect.Width
                    myrect = New RectangleF(myXPos, FirstYPos, 12 * unitWidth, 22)
                    myXPos += myrect.Width
                    myrect = New RectangleF(myXPos, FirstYPos, 18 * unitWidth, 22)
                    e.Graphics.DrawString("Ώρα: " & dtpLeaveDateTime_Time_In.Value.ToString("HH:mm"), fnt_10_Default_1, Brushes.Black, myrect, myStringFormat)
                    FirstYPos += myrect.Height
                    FirstYPos += myrect.Height

                    myXPos = e.MarginBounds.Left
                    myStringFormat.Alignment = StringAlignment.Center
                    myrect = New RectangleF(myXPos, FirstYPos, 24 * unitWidth, 22)
                    e.Graphics.DrawString("Ο/Η Καθηγητής/τρια", fnt_12_Default_1, Brushes.Black, myrect, myStringFormat)
                    myXPos += myrect.Width
                    myrect = New RectangleF(myXPos, FirstYPos, 24 * unitWidth, 22)
                    e.Graphics.DrawString(UserfullName, fnt_12_Default_1, Brushes.Black, myrect, myStringFormat)
                    FirstYPos += myrect.Height
                    FirstYPos += myrect.Height
                    myXPos = e.MarginBounds.Left
                    myStringFormat.Alignment = StringAlignment.Center
                    myrect = New RectangleF(myXPos, FirstYPos, 24 * unitWidth, 22)
                    e.Graphics.DrawString("____________________________", fnt_12_Default_1, Brushes.Black, myrect, myStringFormat)
                    myXPos += myrect.Width


                    myrect = New RectangleF(myXPos, FirstYPos, 24 * unitWidth, 22)
                    e.Graphics.DrawString("____________________________", fnt_12_Default_1, Brushes.Black, myrect, myStringFormat)

                    ' Uses the note that was already read for the first copy, so both halves
                    ' always show the same note.
                    If Not IsDBNull(dtSettings_In.Rows(0).Item("ExcusePermit_In_Note")) Then
                        If Not dtSettings_In.Rows(0).Item("ExcusePermit_In_Note") = "" Then
                            myStringFormat.Alignment = StringAlignment.Near
                            myXPos = e.MarginBounds.Left
                            FirstYPos += myrect.Height
                            myrect = New RectangleF(myXPos, FirstYPos, 6 * unitWidth, 22)
                            e.Graphics.DrawString("ΣΗΜΕΙΩΣΗ:", fnt_10_Bold_1, Brushes.Black, myrect, myStringFormat)
                            myXPos += myrect.Width
                            myrect = New RectangleF(myXPos, FirstYPos, 42 * unitWidth, 44)
                            e.Graphics.DrawString(CStr(dtSettings_In.Rows(0).Item("ExcusePermit_In_Note")), fnt_10_Default_1, Brushes.Black, myrect, myStringFormat)
                            FirstYPos = FirstYPos + 11

                        End If
                    End If

                End If

                ' Paging example with 3 rows. Page 1 prints row 0, sets LastRec to 1 and asks for
                ' another page. Page 2 skips row 0 and prints row 1. Page 3 prints row 2; iCol
                ' then reaches 3, which is not below the row count, so HasMorePages stays False
                ' and the job ends.
                iCol = iCol + 1
                If iCol < dgvStudents_In.RowCount Then
                    LastRec = iCol
                    e.HasMorePages = True

                    Exit For
                End If
                ' This line is reached only after the last row has been printed, and the loop ends
                ' right after it.
                iCol = iCol + 1
            Else
                iCol = iCol + 1
            End If
        Next
        ' Releases the fonts and the StringFormat that were created for this page. The early
        ' return above does the same.
        DisposeAll(fnt_12_Bold, fnt_18_Default, fnt_18_Bold, fnt_18_BoldUnder, fnt_12_Bold_1, fnt_12_BoldUnder_1, fnt_12_Default_1, fnt_14_Default_1, fnt_14_Bold_1, fnt_10_Default_1, fnt_10_Bold_1, fnt_10_BoldItalic_1, fnt_22_BoldUnder, fnt_12_BoldUnder, fnt_12_Default, fnt_9_Default, myStringFormat)
    End Sub


    ''' <summary>
    ''' A change in any of the departure, arrival or return date and time pickers runs both
    ''' refreshes, always in this order.
    ''' </summary>
    Private Sub DtpLeaveDateTime_Date_ValueChanged(sender As Object, e As EventArgs) _
        Handles dtpLeaveDateTime_Date.ValueChanged, dtpLeaveDateTime_Date_In.ValueChanged,
        dtpLeaveDateTime_Time.ValueChanged, dtpLeaveDateTime_Time_In.ValueChanged,
        dtpReturnDateTime.ValueChanged
        MarkStudentsWhoHaveTest()
        GetContactDetails()
    End Sub
    ''' <summary>
    ''' Counts the pages in TabControl1 that report Visible. The form is reset with NewPermit and
    ''' then LoadStartScreen only when exactly one page is visible; a count of zero or of two leaves
    ''' the form as it is.
    ''' </summary>
    Private Sub TabPage_VisibleChanged(sender As Object, e As EventArgs) _
          Handles TabPage1.VisibleChanged, TabPage2.VisibleChanged
        Dim ct As Integer = 0
        For Each tP As TabPage In TabControl1.TabPages
            If tP.Visible Then
                ct += 1
            End If
        Next tP
        If ct = 1 Then
            NewPermit()

            LoadStartScreen()
        End If
    End Sub

End Class
