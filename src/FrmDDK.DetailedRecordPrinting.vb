' Prints each student's yearly activity record and starts the print job that produces it. The
' click handler collects the AM values of the selected grid rows into ListOfStudentsToPrint,
' resets the shared page and position fields, then calls PrintDiplomaWithAnalytikh. That method
' sets up an A4 PrintDocument with 50-unit margins and either prints it or opens a preview.
' PrintStudentAnalytikh draws one student's page: a school header, a student line, then the
' student's approved activities grouped under main, secondary and third names. Its progress is
' shared through ActivityToPrintIndx, StudentToPrintIndx and the caller's ByRef counter, so a
' student whose rows overflow continues on the next page; ForStudentToCheck adds grade totals,
' teacher and date lines and a blank form for missing activities.
Imports System.Data.OleDb
Imports System.Environment
Imports System.Data.SqlClient
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class FrmDDK
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws one page for the student whose AM is stAM, starting from row ActivityToPrintIndx of
    ''' that student's activity query. When the page fills before the rows run out, it saves the
    ''' position, sets e.HasMorePages and returns early. When the student is finished, it resets
    ''' ActivityToPrintIndx to 0.
    ''' </summary>
    Private Sub PrintStudentAnalytikh(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal stAM As Integer, ByRef CurrentStudentToPrintindx As Integer)

        Dim studentAM As Integer = stAM

        Dim leftMargin, font_Size As Single
        Dim Current_Y_Position As Single

        Dim ThisY_Size As Integer

        ' Set the left margin.
        leftMargin = e.MarginBounds.Left
        ' font_Size only sets the size of PrintFont12; the other fonts use fixed sizes.
        font_Size = 12


        Dim printFontName As String = "Arial"
        Dim printBoldStyle As FontStyle = FontStyle.Regular
        Dim printBoldStyleBold As FontStyle = FontStyle.Bold
        Dim printBoldStyleBoldUnderLine As FontStyle = FontStyle.Bold Or FontStyle.Underline

        ' Set the top margin.
        Current_Y_Position = e.MarginBounds.Top

        Dim rectf As RectangleF
        Dim Student_Indx As Integer = 0

        Dim PrintFont1 As Font = New Font(printFontName, 10, printBoldStyle)
        Dim PrintFont2 As Font = New Font(printFontName, 12, printBoldStyle)
        Dim PrintFont22 As Font = New Font(printFontName, 12, printBoldStyleBold)
        Dim PrintFont21 As Font = New Font(printFontName, 14, printBoldStyleBold)
        Dim PrintFont3 As Font = New Font(printFontName, 14, printBoldStyleBoldUnderLine)
        Dim PrintFont31 As Font = New Font(printFontName, 12, printBoldStyleBoldUnderLine)
        Dim PrintFont12 As Font = New Font(printFontName, font_Size, printBoldStyleBoldUnderLine)

        Dim myPen As New Pen(Drawing.Color.Black)
        myPen.DashStyle = Drawing.Drawing2D.DashStyle.Solid

        ' LineLimit shows only lines that fit whole in the rectangle, and EllipsisWord ends
        ' clipped text at a word with an ellipsis. This one StringFormat is shared by every
        ' DrawString below, so each block that changes Alignment sets it back to Near afterwards.
        Dim StrFrmt As New StringFormat(StringFormatFlags.LineLimit)
        StrFrmt.Trimming = StringTrimming.EllipsisWord

        Try

        ' Brushes.Black is a shared system brush, so it is not disposed in the Finally block.
        Dim B = Brushes.Black

        ' DescrNewPage stays False unless the first settings row holds a non-null
        ' DDKPrintDescription. Below, it only decides whether each activity's description line is
        ' printed.
        Dim DescrNewPage As Boolean = False

        Dim DT_Settings As DataTable
        Dim tmpDS = From Settings In Settings_ Select Settings!SchoolName, Settings!SchoolYear, Settings!DDKPrintDescription
        If tmpDS.Count > 0 Then
            If Not IsDBNull(tmpDS.ElementAtOrDefault(0).DDKPrintDescription) Then DescrNewPage = tmpDS.ElementAtOrDefault(0).DDKPrintDescription
        End If

        ' The school name and year are copied into a small table, and only its first row is used
        ' in the header.
        DT_Settings = New DataTable
        DT_Settings.Columns.Add("SchoolName", System.Type.GetType("System.String"))
        DT_Settings.Columns.Add("SchoolYear", System.Type.GetType("System.String"))
        Dim dgRow_Settings As DataRow
        For Each Rw In tmpDS
            dgRow_Settings = DT_Settings.NewRow()
            dgRow_Settings("SchoolName") = Rw.SchoolName
            dgRow_Settings("SchoolYear") = Rw.SchoolYear
            DT_Settings.Rows.Add(dgRow_Settings)

        Next

        ' With no settings row, the user sees a message and nothing is drawn. The Finally block
        ' still runs, and HasMorePages stays False, so the job ends.
        If DT_Settings.Rows.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbNewLine & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", vbInformation, "Όνομα Σχολείου και Σχολική χρονιά")
            Exit Sub
        End If
        '--1--
        ThisY_Size = 22
        leftMargin = e.MarginBounds.Left
        StrFrmt.Alignment = StringAlignment.Near
        ' Two half-width rectangles on the same line put the school name at the left edge and the
        ' school year at the right edge.
        rectf = New RectangleF(leftMargin, Current_Y_Position, e.MarginBounds.Width / 2, ThisY_Size)
        e.Graphics.DrawString(DT_Settings.Rows(0)("SchoolName"), PrintFont1, B, rectf, StrFrmt)

        leftMargin += rectf.Width
        StrFrmt.Alignment = StringAlignment.Far
        rectf = New RectangleF(leftMargin, Current_Y_Position, e.MarginBounds.Width / 2, ThisY_Size)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & DT_Settings.Rows(0)("SchoolYear"), PrintFont1, B, rectf, StrFrmt)

        leftMargin += rectf.Width
        Current_Y_Position += rectf.Height

        leftMargin = e.MarginBounds.Left
        StrFrmt.Alignment = StringAlignment.Center
        rectf = New RectangleF(leftMargin, Current_Y_Position, e.MarginBounds.Width, 2 * ThisY_Size)
        e.Graphics.DrawString("ΠΡΟΓΡΑΜΜΑ ΔΗΜΙΟΥΡΓΙΚΟΤΗΤΑ - ΔΡΑΣΗ - ΚΟΙΝΩΝΙΚΗ ΠΡΟΣΦΟΡΑ", PrintFont22, B, rectf, StrFrmt)

        Current_Y_Position += rectf.Height

        leftMargin = e.MarginBounds.Left
        rectf = New RectangleF(leftMargin, Current_Y_Position, e.MarginBounds.Width, 2 * ThisY_Size)

        ' ForStudentToCheck picks the title variant here and also turns on the check-only parts
        ' further down.
        If ForStudentToCheck Then
            e.Graphics.DrawString("ΑΝΑΛΥΤΙΚΗ ΚΑΤΑΣΤΑΣΗ ΣΥΜΜΕΤΟΧΗΣ ΕΤΟΥΣ - ΑΤΟΜΙΚΗ ΑΞΙΟΛΟΓΗΣΗ", PrintFont22, B, rectf, StrFrmt)
        Else
            e.Graphics.DrawString("ΑΝΑΛΥΤΙΚΗ ΚΑΤΑΣΤΑΣΗ ΣΥΜΜΕΤΟΧΗΣ ΕΤΟΥΣ", PrintFont22, B, rectf, StrFrmt)
        End If

        Current_Y_Position += rectf.Height

        '--2--
        leftMargin = e.MarginBounds.Left
        ' This rectangle is never drawn; its half height of 11 only spaces the text below the
        ' rule.
        rectf = New RectangleF(leftMargin, Current_Y_Position, e.MarginBounds.Width, ThisY_Size / 2)

        e.Graphics.DrawLine(myPen, leftMargin, Current_Y_Position, leftMargin + e.MarginBounds.Width, Current_Y_Position)

        Current_Y_Position += rectf.Height

        '--3--
        StrFrmt.Alignment = StringAlignment.Near

        leftMargin = e.MarginBounds.Left
        ' The label takes 220 units and the name 350, so the class column gets MarginBounds.Width
        ' - 570 and its right-aligned text ends at the right margin.
        rectf = New RectangleF(leftMargin, Current_Y_Position, 220, ThisY_Size)
        e.Graphics.DrawString("ΟΝΟΜΑ ΜΑΘΗΤΗ/ΤΡΙΑΣ:", PrintFont2, B, rectf, StrFrmt)

        leftMargin += rectf.Width

        ' The student row is found by AM, and only its first match is used for the name and class.
        Dim DtSt = From st In Students_ Where st.Item("AM") = studentAM Select st!LastName, st!FirstName, st![Class]

        StrFrmt.Alignment = StringAlignment.Near
        rectf = New RectangleF(leftMargin, Current_Y_Position, 350, ThisY_Size)
        e.Graphics.DrawString(DtSt.ElementAtOrDefault(0).LastName & " " & DtSt.ElementAtOrDefault(0).FirstName, PrintFont2, B, rectf, StrFrmt)

        leftMargin += rectf.Width

        StrFrmt.Alignment = StringAlignment.Far
        rectf = New RectangleF(leftMargin, Current_Y_Position, e.MarginBounds.Width - 570, ThisY_Size)
        e.Graphics.DrawString("ΤΜΗΜΑ: " & DtSt.ElementAtOrDefault(0).Class, PrintFont2, B, rectf, StrFrmt)

        Current_Y_Position += rectf.Height
        '--4--
        leftMargin = e.MarginBounds.Left
        rectf = New RectangleF(leftMargin, Current_Y_Position, e.MarginBounds.Width, ThisY_Size / 2)

        e.Graphics.DrawLine(myPen, leftMargin, Current_Y_Position, leftMargin + e.MarginBounds.Width, Current_Y_Position)

        Current_Y_Position += rectf.Height

        ' The ORDER BY must match the heading logic below. A heading is printed only when its name
        ' differs from the previous row, so unsorted rows would repeat headings. studentAM is an
        ' Integer, so only digits are concatenated.
        Dim Sql As String = "  SELECT [Activities_CategoryID],[Activity_MainName],[Activity_SecondaryName],[Activity_ThirdName],Activities.DDKGrade, ActDesc," &
                                " [ActTeacherName], ActSupervisor, ActDate" &
                                " FROM [Activities_Categories] JOIN Activities" &
                                " ON Activities_CategoryID=ActCategoryID" &
                                " JOIN Activities_ActAM" &
                                " ON Activities.ActivityID=Activities_ActAM.ActivityID" &
                                " JOIN Activities_ddk_Approve" &
                                " ON Activities.ActivityID=Activities_ddk_Approve.ActivityID" &
                                " WHERE IncludeInDDK=1 AND Activities_ActAM.ActAM=" & studentAM & " AND Approved=1" &
                                " ORDER BY Activity_MainName, Activity_SecondaryName, Activity_ThirdName"

        Dim Sql_StudentActivities_RecNo As Integer = -10
        Dim DT_StudentActivities As DataTable = RunSqlAccessR(Sql, Sql_StudentActivities_RecNo, 0)

        StrFrmt.Alignment = StringAlignment.Near
        ' These hold the headings printed so far. They start empty at each call, so a page that
        ' resumes mid-student prints the current headings again before its first row.
        Dim lastActivityMainName As String = ""
        Dim lastActivitySecondaryName As String = ""
        Dim lastActivityThirdName As String = ""
        Dim ActivityIndx As Integer = 0
        For Each StudentActivityrw As DataRow In DT_StudentActivities.Rows

            ' Rows before ActivityToPrintIndx were printed on earlier pages and are only counted.
            ' For example, with ActivityToPrintIndx = 3, rows 0 to 2 take the Else branch and
            ' drawing starts at row 3. ActivityIndx therefore always equals the number of rows
            ' handled so far.
            If ActivityToPrintIndx <= ActivityIndx Then
                ActivityIndx += 1

                '--5--  Activity main name
                Dim ActivityMainName As String = StudentActivityrw("Activity_MainName")
                ' A change of main name also clears the lower two headings, so they print again
                ' under the new main name even when their text is unchanged. Rows
                ' (A,X,P),(A,X,P),(B,X,P) print A,X,P, then nothing, then B,X,P.
                If lastActivityMainName <> ActivityMainName Then

                    leftMargin = e.MarginBounds.Left
                    rectf = New RectangleF(leftMargin, Current_Y_Position, e.MarginBounds.Width, ThisY_Size)
                    e.Graphics.DrawString(ActivityMainName, PrintFont22, B, rectf, StrFrmt)

                    lastActivityMainName = ActivityMainName
                    lastActivitySecondaryName = ""
                    lastActivityThirdName = ""

                    Current_Y_Position += rectf.Height

                End If

                Dim ActivitySecondaryName As String = StudentActivityrw("Activity_SecondaryName")
                If lastActivitySecondaryName <> ActivitySecondaryName Then

                    leftMargin = e.MarginBounds.Left + 50
                    Dim MyStri As String = Replace(ActivitySecondaryName, vbNewLine, " ")
                    ' The height is measured at the same wrap width used for drawing, plus 5 units
                    ' of padding. The rectangle is never shorter than 22, so a heading that wraps
                    ' to several lines pushes the next line down by its full height.
                    Dim stringSize As Integer = CInt(e.Graphics.MeasureString(MyStri, PrintFont22, e.MarginBounds.Width - 50, StringFormat.GenericDefault).Height)
                    stringSize += 5

                    rectf = New RectangleF(leftMargin, Current_Y_Position, e.MarginBounds.Width - 50, Math.Max(ThisY_Size, stringSize))

                    e.Graphics.DrawString(MyStri, PrintFont22, B, rectf, StrFrmt)

                    lastActivitySecondaryName = ActivitySecondaryName
                    lastActivityThirdName = ""

                    Current_Y_Position += rectf.Height

                End If

                Dim ActivityThirdName As String = StudentActivityrw("Activity_ThirdName")
                ' Changing the third name is what starts a new activity group, and only in that
                ' case is the group heading drawn.
                If lastActivityThirdName <> ActivityThirdName Then
                    lastActivityThirdName = ActivityThirdName

                    leftMargin = e.MarginBounds.Left + 100

                    If ForStudentToCheck = True Then
                        Dim MyActivityThirdName As String = Replace(StudentActivityrw("Activity_ThirdName"), vbNewLine, " ")
                        Dim stringSize As Integer = CInt(e.Graphics.MeasureString(MyActivityThirdName, PrintFont2, 500, StringFormat.GenericDefault).Height)
                        stringSize += 5

                        rectf = New RectangleF(leftMargin, Current_Y_Position, 500, Math.Max(ThisY_Size, stringSize))
                        e.Graphics.DrawString(MyActivityThirdName, PrintFont2, B, rectf, StrFrmt)

                        leftMargin += rectf.Width

                        Dim TotDDKGrade As Integer = 0
                        ' The total is summed over every row of the whole query that shares all
                        ' three names, including rows on other pages. Single quotes are doubled so
                        ' names containing quotes still parse in the filter. Two matching rows
                        ' with grades 3 and 2 show a total of 5.
                        For Each rw As DataRow In DT_StudentActivities.Select("Activity_MainName='" & Replace(ActivityMainName, "'", "''") & "' AND Activity_SecondaryName='" & Replace(ActivitySecondaryName, "'", "''") & "' AND Activity_ThirdName='" & Replace(ActivityThirdName, "'", "''") & "'")
                            TotDDKGrade += rw.Item("DDKGrade")
                        Next

                        StrFrmt.Alignment = StringAlignment.Far
                        ' The left offset of 100 plus the 500-wide name leaves MarginBounds.Width
                        ' - 600, so the total is right-aligned against the right margin.
                        rectf = New RectangleF(leftMargin, Current_Y_Position, e.MarginBounds.Width - 500 - 100, Math.Max(ThisY_Size, stringSize))
                        e.Graphics.DrawString("(Συν.: " & TotDDKGrade & ")", PrintFont2, B, rectf, StrFrmt)

                        StrFrmt.Alignment = StringAlignment.Near

                    Else
                        Dim MyActivityThirdName As String = Replace(StudentActivityrw("Activity_ThirdName"), vbNewLine, " ")
                        Dim stringSize As Integer = CInt(e.Graphics.MeasureString(MyActivityThirdName, PrintFont2, e.MarginBounds.Width - 100, StringFormat.GenericDefault).Height)
                        stringSize += 5

                        rectf = New RectangleF(leftMargin, Current_Y_Position, e.MarginBounds.Width - 100, Math.Max(ThisY_Size, stringSize))
                        e.Graphics.DrawString(MyActivityThirdName, PrintFont2, B, rectf, StrFrmt)

                    End If

                    Current_Y_Position += rectf.Height

                End If
                Dim MyActivity As String

                ' The description line appears only when it is non-empty and the setting is on. In
                ' the check variant the row's DDK grade is appended; otherwise the description is
                ' printed alone.
                If StudentActivityrw("ActDesc") <> "" And DescrNewPage = True Then
                    leftMargin = e.MarginBounds.Left + 150

                    MyActivity = Replace(StudentActivityrw("ActDesc"), vbNewLine, " ") & "  -  Μον. ΔΔΚ - " & StudentActivityrw("DDKGrade")
                    If ForStudentToCheck = False Then MyActivity = Replace(StudentActivityrw("ActDesc"), vbNewLine, " ")

                    ' The same width is used for measuring and for the rectangle, so the measured
                    ' height matches the drawn text.
                    Dim stringSize As Integer = CInt(e.Graphics.MeasureString(MyActivity, PrintFont2, e.MarginBounds.Width - 150 - e.MarginBounds.Left, StringFormat.GenericDefault).Height)
                    stringSize += 5

                    rectf = New RectangleF(leftMargin, Current_Y_Position, e.MarginBounds.Width - 150 - e.MarginBounds.Left, Math.Max(ThisY_Size, stringSize))
                    e.Graphics.DrawString(MyActivity, PrintFont2, B, rectf, StrFrmt)

                    Current_Y_Position += rectf.Height

                End If

                If ForStudentToCheck = True Then
                    ' The supervisor, when present, replaces the teacher name; either one is
                    ' printed right-aligned, followed by the activity date in parentheses.
                    MyActivity = Replace(StudentActivityrw("ActTeacherName"), vbNewLine, " ")
                    If StudentActivityrw("ActSupervisor").ToString <> "" Then MyActivity = Replace(StudentActivityrw("ActSupervisor"), vbNewLine, " ")

                    leftMargin = e.MarginBounds.Left
                    StrFrmt.Alignment = StringAlignment.Far

                    Dim mp As String = MyActivity & " (" & StudentActivityrw("ActDate") & ")"
                    Dim stringSize As Integer = CInt(e.Graphics.MeasureString(mp, PrintFont2, e.MarginBounds.Width, StringFormat.GenericDefault).Height)
                    stringSize += 5

                    rectf = New RectangleF(leftMargin, Current_Y_Position, e.MarginBounds.Width, Math.Max(ThisY_Size, stringSize))
                    e.Graphics.DrawString(MyActivity & " (" & StudentActivityrw("ActDate") & ")", PrintFont2, B, rectf, StrFrmt)

                    Current_Y_Position += rectf.Height

                    StrFrmt.Alignment = StringAlignment.Near
                End If

                ' This block runs only after the last row has been handled, so the overall total
                ' appears once, at the end of the student's record.
                If ActivityIndx = DT_StudentActivities.Rows.Count Then
                    If ForStudentToCheck = True Then
                        ' The sum is grouped by the student, so it returns at most one row; with
                        ' no row the total stays 0.
                        Sql = "SELECT SUM(Activities.DDKGrade) AS TotDDKGrade" &
                            " FROM Activities_Categories" &
                            " JOIN Activities" &
                            " ON Activities_CategoryID=ActCategoryID" &
                            " JOIN Activities_ActAM" &
                            " ON Activities.ActivityID=Activities_ActAM.ActivityID" &
                            " JOIN Activities_ddk_Approve ON Activities_ddk_Approve.ActivityID = Activities.ActivityID " &
                            " WHERE IncludeInDDK=1" &
                            " AND Activities_ActAM.ActAM=" & studentAM & "  AND Approved=1" &
                            " GROUP BY Activities_ActAM.ActAM"

                        Dim Sql_PopulateGrades_RecNo As Integer = -10
                        Dim DT_PopulateGrades As DataTable = RunSqlAccessR(Sql, Sql_PopulateGrades_RecNo, 0)

                        Dim TotDDKGrades As Integer = 0

                        If DT_PopulateGrades.Rows.Count > 0 Then
                            TotDDKGrades = DT_PopulateGrades.Rows(0).Item("TotDDKGrade")
                        End If

                        ' The height of the last drawn rectangle is added as a gap before the
                        ' total line.
                        Current_Y_Position += rectf.Height

                        leftMargin = e.MarginBounds.Left + 100

                        rectf = New RectangleF(leftMargin, Current_Y_Position, 500, ThisY_Size)
                        ' An empty left column keeps the overall total in the same right-aligned
                        ' column as the per-group totals above, which use the same 100 and 500
                        ' offsets.
                        e.Graphics.DrawString("", PrintFont2, B, rectf, StrFrmt)

                        leftMargin += rectf.Width
                        StrFrmt.Alignment = StringAlignment.Far
                        rectf = New RectangleF(leftMargin, Current_Y_Position, e.MarginBounds.Width - 500 - 100, ThisY_Size)
                        e.Graphics.DrawString("Σύνολο: " & TotDDKGrades, PrintFont2, B, rectf, StrFrmt)
                        StrFrmt.Alignment = StringAlignment.Near
                    End If
                End If

                ' Break when fewer than two lines (44 units) remain below. For example, with a
                ' margin height of 1069, a Y of 1030 breaks. The second test means the last row
                ' never forces a break here, so the end-of-record logic below always runs for it.
                If Current_Y_Position + (2 * ThisY_Size) > e.MarginBounds.Height And ActivityIndx < DT_StudentActivities.Rows.Count Then
                    ' Both the shared StudentToPrintIndx and the caller's counter are set one
                    ' below the caller's value. ActivityToPrintIndx keeps how many rows are done,
                    ' so the next call skips exactly those rows.
                    StudentToPrintIndx = CurrentStudentToPrintindx - 1
                    CurrentStudentToPrintindx -= 1
                    ActivityToPrintIndx = ActivityIndx
                    e.HasMorePages = True
                    Exit Sub
                End If
            Else
                ActivityIndx += 1
            End If

        Next

        ' BLCheckSign is set only when the blank correction form gets drawn.
        Dim BLCheckSign As Boolean = False
        ' The form needs 8 lines of 22 = 176 units: one note line, one header row, four blank rows
        ' and a two-line closing note.
        If ForStudentToCheck = True And Current_Y_Position + ThisY_Size + (7 * ThisY_Size) <= e.MarginBounds.Height Then
            BLCheckSign = True
            Current_Y_Position += rectf.Height

            leftMargin = e.MarginBounds.Left
            rectf = New RectangleF(leftMargin, Current_Y_Position, e.MarginBounds.Width, ThisY_Size)
            e.Graphics.DrawString("Αν συμμετείχατε σε δραστηριότητες και αυτές δεν εμφανίζονται πιο πάνω, παρακαλώ συμπληρώστε:", PrintFont1, B, rectf, StrFrmt)

            Current_Y_Position += rectf.Height

            ' Header captions are centred vertically in their grey cells; LineAlignment is
            ' restored afterwards because the StringFormat is shared.
            StrFrmt.LineAlignment = StringAlignment.Center
            leftMargin = e.MarginBounds.Left
            rectf = New RectangleF(leftMargin, Current_Y_Position, e.MarginBounds.Width - 200, ThisY_Size)

            e.Graphics.FillRectangle(Brushes.LightGray, rectf.X, rectf.Y, rectf.Width, rectf.Height)
            e.Graphics.DrawRectangle(Pens.Black, rectf.X, rectf.Y, rectf.Width, rectf.Height)
            e.Graphics.DrawString("Όνομα Δραστηριότητας", PrintFont22, B, rectf, StrFrmt)

            leftMargin += rectf.Width

            rectf = New RectangleF(leftMargin, Current_Y_Position, 200, ThisY_Size)

            e.Graphics.FillRectangle(Brushes.LightGray, rectf.X, rectf.Y, rectf.Width, rectf.Height)
            e.Graphics.DrawRectangle(Pens.Black, rectf.X, rectf.Y, rectf.Width, rectf.Height)
            e.Graphics.DrawString("Όνομα Καθηγητή", PrintFont22, B, rectf, StrFrmt)
            Current_Y_Position += rectf.Height
            StrFrmt.LineAlignment = StringAlignment.Near

            ' These are four empty two-column rows, with the activity column MarginBounds.Width -
            ' 200 wide and the teacher column 200 wide.
            For i As Integer = 1 To 4

                leftMargin = e.MarginBounds.Left
                rectf = New RectangleF(leftMargin, Current_Y_Position, e.MarginBounds.Width - 200, ThisY_Size)
                e.Graphics.DrawRectangle(Pens.Black, rectf.X, rectf.Y, rectf.Width, rectf.Height)

                leftMargin += rectf.Width

                rectf = New RectangleF(leftMargin, Current_Y_Position, 200, ThisY_Size)
                e.Graphics.DrawRectangle(Pens.Black, rectf.X, rectf.Y, rectf.Width, rectf.Height)

                Current_Y_Position += rectf.Height
            Next

            leftMargin = e.MarginBounds.Left
            rectf = New RectangleF(leftMargin, Current_Y_Position, e.MarginBounds.Width, 2 * ThisY_Size)
            e.Graphics.DrawString("Αν εντοπίσετε οποιοδήποτε άλλο λάθος όπως τυπογραφικό, ορθογραφικό ή δραστηριότητα να εμφανίζεται δύο φορές παρακαλώ ενημερώστε τον υπεύθυνο καθηγητή σας.", PrintFont1, B, rectf, StrFrmt)
            Current_Y_Position += rectf.Height

        Else
            ' When the form does not fit, another page is requested if rows are still unprinted or
            ' the check variant still owes its form. On that page every row is skipped and only
            ' the header, headings logic and form run.
            If ActivityIndx < DT_StudentActivities.Rows.Count Or (BLCheckSign = False And ForStudentToCheck = True) Then
                StudentToPrintIndx = CurrentStudentToPrintindx - 1
                CurrentStudentToPrintindx -= 1
                ActivityToPrintIndx = ActivityIndx
                e.HasMorePages = True
                Exit Sub
            End If
        End If
        ' Reaching this point means the student is complete, so the next student starts from its
        ' first activity row.
        ActivityToPrintIndx = 0

        Finally
            ' Finally also runs on each Exit Sub above, so every font, the pen and the
            ' StringFormat are released on every path.
            PrintFont1.Dispose()
            PrintFont2.Dispose()
            PrintFont22.Dispose()
            PrintFont21.Dispose()
            PrintFont3.Dispose()
            PrintFont31.Dispose()
            PrintFont12.Dispose()
            myPen.Dispose()
            StrFrmt.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Sets up the plain (non-check) record job for the students selected in dgvStudents and starts
    ''' printing.
    ''' </summary>
    Private Sub CmdPrint_Student_Diploma_with_analytikh_Click(sender As Object, e As EventArgs) Handles cmdPrint_Student_Diploma_with_analytikh.Click
        PrintingDiplomaOrAnalytikh = 1

        PageToPrint = 0
        ForStudentToCheck = False

        ' Clearing the list first means only the current selection is printed, in the order
        ' dgvStudents.SelectedRows returns it.
        ListOfStudentsToPrint = Nothing

        For Each dgvofstudentrw As DataGridViewRow In dgvStudents.SelectedRows

            If IsNothing(ListOfStudentsToPrint) Then
                ReDim ListOfStudentsToPrint(0)
                ListOfStudentsToPrint(0) = dgvofstudentrw.Cells("AM").Value
            Else
                ' ReDim Preserve to the old Length adds exactly one slot. For example, Length 2
                ' becomes an upper bound of 2, which is Length 3, and the new AM goes to index 2.
                ReDim Preserve ListOfStudentsToPrint(ListOfStudentsToPrint.Length)
                ListOfStudentsToPrint(ListOfStudentsToPrint.Length - 1) = dgvofstudentrw.Cells("AM").Value
            End If
        Next

        ActivityToPrintIndx = 0
        StudentToPrintIndx = 0

        ' With no selected rows the list stays Nothing, so the user sees a message and no job is
        ' created.
        If Not IsNothing(ListOfStudentsToPrint) Then
            PrintDiplomaWithAnalytikh()

        Else
            MessageBox.Show("Δεν έχετε επιλέξει κανένα μαθητή για εκτύπωση." & vbNewLine & "Η εκτύπωση δεν μπορεί να συνεχίσει.", "Εκτύπωση", MessageBoxButtons.OK, MessageBoxIcon.Information,
                                           MessageBoxDefaultButton.Button1)
        End If

    End Sub
    ''' <summary>
    ''' Builds the PrintDocument, fixes it to portrait A4 when the printer offers A4, shows the
    ''' print dialog, and then either prints or previews.
    ''' </summary>
    Public Sub PrintDiplomaWithAnalytikh()
        Dim docToPrint As New PrintDocument()
        ' Each page is produced by PrintDocument6_PrintPage, which reads the shared position
        ' fields reset below.
        AddHandler docToPrint.PrintPage, AddressOf PrintDocument6_PrintPage
        ' Printing from the preview starts the job again, so the positions are reset at its start.
        AddHandler docToPrint.BeginPrint, Sub(s As Object, ev As PrintEventArgs)
                                              PrintingDiplomaOrAnalytikh = 1
                                              PageToPrint = 0
                                              ActivityToPrintIndx = 0
                                              StudentToPrintIndx = 0
                                          End Sub

        ' Please set this Landscape value depending upon your need only.
        docToPrint.DefaultPageSettings.Landscape = False

        ' If the default printer lists no A4 size, the loop ends without a match and the printer's
        ' default paper size stays in place.
        For ips As Integer = 0 To docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes(ips).Kind = PaperKind.A4 Then
                docToPrint.DefaultPageSettings.PaperSize = docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes(ips)
                Exit For
            End If
        Next

        ' PrintDocument margins are in hundredths of an inch, so 50 is half an inch on every side;
        ' MarginBounds in the page handler is derived from them.
        docToPrint.DefaultPageSettings.Margins.Left = 50
        docToPrint.DefaultPageSettings.Margins.Right = 50
        docToPrint.DefaultPageSettings.Margins.Top = 50
        docToPrint.DefaultPageSettings.Margins.Bottom = 50

        Dim ppDialog As New PrintDialog()

        ppDialog.Document = docToPrint

        Dim RslDlgResult As DialogResult = ppDialog.ShowDialog()

        ' Continue only when user has confirmed to start printing.
        If RslDlgResult = DialogResult.OK Then
            ' The dialog may have switched to a printer with a different paper list, so A4 is
            ' searched for again on the chosen printer before printing.
            For ipsi As Integer = 0 To docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
                If docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes(ipsi).Kind = PaperKind.A4 Then
                    docToPrint.DefaultPageSettings.PaperSize = docToPrint.DefaultPageSettings.PrinterSettings.PaperSizes(ipsi)
                    Exit For
                End If
            Next
            docToPrint.Print()
        Else
            ' Any dialog result other than OK opens a print preview of the same document instead
            ' of printing.
            Dim PPreview As New PrintPreviewDialog
            PPreview.Document = docToPrint
            PPreview.ShowDialog()
        End If
    End Sub

End Class
