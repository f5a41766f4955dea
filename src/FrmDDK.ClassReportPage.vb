' Draws one printed page of a per-class activity report each time the print engine raises
' PrintPage, and resumes where the previous page stopped. It first builds the list of classes:
' either every class the teacher may report on or the class selected in the grid. Each class gets
' two kinds of page. First come the activities the whole class took part in, always closed with a
' page break. Then come the class's students, each followed by the activities they attended,
' grouped by main and secondary activity name. Progress across pages lives in values kept outside
' the method (ClassToBePrintedIndx, PrintingClass, AllClassActivityCount, StudentToPrintIndx,
' Activity_MainNameIndx, Activity_SecondaryNameIndx, ActDetailIndx), which each call reads to skip
' finished work and rewrites before setting HasMorePages.
Imports System.DirectoryServices
Imports Excel = Microsoft.Office.Interop.Excel
Imports Word = Microsoft.Office.Interop.Word
Imports System.Drawing.Printing
Imports System.Drawing.Text

Partial Public Class FrmDDK
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Called once per page. Returning with HasMorePages True asks for another call, which picks up
    ''' from the stored resume indexes. Returning without setting it ends the print job.
    ''' </summary>
    Public Sub PrintDocument2_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)
        Dim Sql As String
        Dim dt As DataTable

        ' Starts as an empty array, so if the class query returns no rows, the main loop never
        ' runs and the page comes out blank with no further pages.
        Dim AllClasses() As String = New String() {}

        ' Holds an IN (...) subquery fragment that is spliced after "AND Class". Single quotes in
        ' the teacher name are doubled so the name stays a valid SQL string literal.
        Dim allClassesToPrint_ As String
        If chkPrintAllClasses.Checked Then

            allClassesToPrint_ = "IN (SELECT dtClass FROM tblExtraDuties WHERE dtApproved=1 and dtTeacherName='" & Replace(TeacherName, "'", "''") & "' AND (dtType=2 or dtType=3 or dtType=5))"

            ' The default query lists every distinct non-empty class among students whose AM is at
            ' most AM_Length characters long, sorted by class name.
            Sql = "SELECT DISTINCT Class AS Τμήμα FROM students WHERE class<>'' AND LEN(AM)<=" & AM_Length & " ORDER BY Class"
            ' When "show all" is unchecked, the list is narrowed to classes named in approved
            ' tblExtraDuties rows for this teacher whose dtType is 2, 3 or 5.
            If chkShowAll.Checked = False Then Sql = "SELECT DISTINCT Class AS Τμήμα FROM students WHERE class<>'' AND LEN(AM)<=" & AM_Length & " AND Class " & allClassesToPrint_ & " ORDER BY Class"
            dt = RunSqlAccessR(Sql, -10, 0)

            ' Grows AllClasses one slot per row with ReDim Preserve, keeping the query's ORDER BY
            ' Class order. Each slot's 1-based position later becomes classCnt.
            Dim sPos As Integer = 0
            For Each classRow As DataRow In dt.Rows
                ReDim Preserve AllClasses(sPos)
                AllClasses(sPos) = classRow!Τμήμα
                sPos = sPos + 1
            Next
        Else
            ' Single-class mode prints only the class in the grid's current cell. With no current
            ' cell, the user is told and the method returns before any drawing, so the page is
            ' empty and printing stops.
            If Not IsNothing(dgvClasses.CurrentCell) Then
                ReDim Preserve AllClasses(0)
                AllClasses(0) = dgvClasses.CurrentCell.Value
            Else
                MsgBox("Δεν έχετε επιλέξει τμήμα. Η εκτύπωση δεν μπορέι να συνεχίσει", MsgBoxStyle.Information, "Αδυναμία Εκτύπωσης")
                Exit Sub
            End If

        End If

        ' xPos and yPos are a drawing cursor inside the printer margins. yPos only grows during a
        ' page, and xPos is reset to the left margin at the start of each row.
        Dim xPos As Single = e.MarginBounds.Left
        Dim fontSize As Integer = 12
        Dim fName As String = "Arial"
        Dim fStyleReg As FontStyle = FontStyle.Regular
        Dim fStyleBold As FontStyle = FontStyle.Bold
        Dim fStyleBoldUnder As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim yPos As Single = e.MarginBounds.Top
        Dim rect As RectangleF
        Dim lineCount0 As Integer

        Dim font10Reg As Font = New Font(fName, 10.0F, fStyleReg)
        Dim font12Reg As Font = New Font(fName, 12.0F, fStyleReg)
        Dim font12Bold As Font = New Font(fName, 12.0F, fStyleBold)
        Dim font14Bold As Font = New Font(fName, 14.0F, fStyleBold)
        ' Or-ing Bold with the Bold|Underline style still gives Bold plus Underline. font12U is
        ' built from fStyleBoldUnder as well, so it is also bold and underlined.
        Dim font14BoldU As Font = New Font(fName, 14.0F, fStyleBold Or fStyleBoldUnder)
        Dim font12BoldU As Font = New Font(fName, 12.0F, fStyleBold Or fStyleBoldUnder)
        Dim font12U As Font = New Font(fName, fontSize, fStyleBoldUnder)
        ' LineLimit keeps GDI+ from drawing a partly visible last line inside a rectangle, and
        ' EllipsisWord ends clipped text with "..." at a word boundary. Together they keep
        ' over-long cell text inside the fixed-height boxes.
        Dim strFormat As StringFormat = New StringFormat(StringFormatFlags.LineLimit)
        strFormat.Trimming = StringTrimming.EllipsisWord
        ' Brushes.Black is a shared stock brush, which is why it is left out of the Finally
        ' block's Dispose calls.
        Dim br As Brush = Brushes.Black
        ' The Try/Finally makes sure the fonts and the StringFormat are disposed on every exit
        ' path, including each Exit Sub used to end a page.
        Try
        ' classCnt is the 1-based position of CurrentClass in AllClasses. It is compared against
        ' ClassToBePrintedIndx so that classes finished on earlier pages are skipped without
        ' drawing.
        Dim classCnt As Integer = 0
        For Each CurrentClass As String In AllClasses
            classCnt += 1
            If classCnt >= ClassToBePrintedIndx Then

                'check if school name has been set

                Dim q = (From Settings In mdCopyTablesToPublicVar.Settings_ Select SchoolName = Settings!SchoolName, SchoolYear = Settings("SchoolYear"))
                ' Copies SchoolName and SchoolYear from the in-memory settings rows into a small
                ' table. Only row 0 is printed. If there are no settings rows, the user is told to
                ' set them and printing ends.
                dt = New DataTable()
                dt.Columns.Add("SchoolName", Type.GetType("System.String"))
                dt.Columns.Add("SchoolYear", Type.GetType("System.String"))
                For Each s In q
                    Dim row As DataRow = dt.NewRow()
                    row("SchoolName") = s.SchoolName
                    row("SchoolYear") = s.SchoolYear
                    dt.Rows.Add(row)
                Next
                If dt.Rows.Count = 0 Then
                    MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbNewLine & _
                           "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
                    Exit Sub
                End If

                xPos = e.MarginBounds.Left  'reset to default
                strFormat.Alignment = StringAlignment.Near
                ' The header line is split into two half-width cells: the school name left-aligned
                ' and the school year right-aligned. It is repeated at the top of every page
                ' because each call redraws it before branching.
                rect = New RectangleF(xPos, yPos, e.MarginBounds.Width / 2, 22)
                e.Graphics.DrawString(dt.Rows(0)("SchoolName"), font10Reg, br, rect, strFormat)
                xPos = xPos + rect.Width
                strFormat.Alignment = StringAlignment.Far
                rect = New RectangleF(xPos, yPos, e.MarginBounds.Width / 2, 22)
                e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & dt.Rows(0)("SchoolYear"), font10Reg, br, rect, strFormat)
                xPos = xPos + rect.Width
                yPos = yPos + rect.Height


                ' PrintingClass selects the page type. True draws the whole-class activity table
                ' for CurrentClass. False draws the per-student listing. This block always ends
                ' the page by flipping the flag and requesting another page.
                If PrintingClass Then
                    Dim ClassActivityIDs() As Integer

                    xPos = e.MarginBounds.Left
                    strFormat.Alignment = StringAlignment.Center
                    rect = New RectangleF(xPos, yPos, e.MarginBounds.Width, 22)
                    e.Graphics.DrawString("ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ ΤΜΗΜΑΤΟΣ: " & CurrentClass, font14BoldU, br, rect, strFormat)
                    xPos = xPos + rect.Width
                    yPos = yPos + rect.Height

                    xPos = e.MarginBounds.Left
                    strFormat.Alignment = StringAlignment.Near
                    rect = New RectangleF(xPos, yPos, e.MarginBounds.Width, 22)
                    e.Graphics.DrawString("Δραστηριότητες στις οποίες συμμετείχε ολόκληρο το τμήμα:", font12BoldU, br, rect, strFormat)
                    xPos = xPos + rect.Width
                    yPos = yPos + rect.Height

                    ' The four column widths split the margin width. The divisions give Doubles
                    ' that are rounded when stored in Integers. For example, a width of 650 gives
                    ' W1 = 217, W2 = 160, W3 = 162 (162.5 rounds to even) and W4 = 650-217-160-162
                    ' = 111.
                    Dim W1, W2, W3, W4 As Integer
                    W1 = e.MarginBounds.Width / 3
                    W2 = 160
                    W3 = e.MarginBounds.Width / 4
                    W4 = e.MarginBounds.Width - W1 - W2 - W3
                    ' The header row height is the number of lines that "Υπεύθυνος Καθηγητής"
                    ' needs at width W3 times 22. All four header cells share this height so their
                    ' borders line up.
                    lineCount0 = NoLines("Υπεύθυνος Καθηγητής", W3, e, font12Bold)

                    xPos = e.MarginBounds.Left
                    strFormat.Alignment = StringAlignment.Center
                    ' LineAlignment is set to Center here and not reset later in this block, so
                    ' the activity rows below are also vertically centred in their cells.
                    strFormat.LineAlignment = StringAlignment.Center
                    rect = New RectangleF(xPos, yPos, W1, lineCount0 * 22)
                    e.Graphics.DrawString("Δραστηριότητα", font12Bold, br, rect, strFormat)
                    e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
                    xPos = xPos + rect.Width

                    rect = New RectangleF(xPos, yPos, W2, lineCount0 * 22)
                    e.Graphics.DrawString("Ημερομηνία", font12Bold, br, rect, strFormat)
                    e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
                    xPos = xPos + rect.Width

                    rect = New RectangleF(xPos, yPos, W3, lineCount0 * 22)
                    e.Graphics.DrawString("Υπεύθυνος Καθηγητής", font12Bold, br, rect, strFormat)
                    e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
                    xPos = xPos + rect.Width

                    rect = New RectangleF(xPos, yPos, W4, lineCount0 * 22)
                    e.Graphics.DrawString("Περιγραφή", font12Bold, br, rect, strFormat)
                    e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
                    xPos = xPos + rect.Width
                    yPos = yPos + rect.Height

                    'Find class activities here
                    ClassActivityIDs = Nothing
                    ' ActTmSynd is matched with LIKE '%class%', so any activity whose ActTmSynd
                    ' text contains the class name anywhere is returned. The class name's single
                    ' quotes are doubled before it is placed in the literal.
                    Sql = "SELECT [ActivityID], [ActName],[ActDesc],[ActPeriod],[ActDate],[ActTmSynd],[ActAM],[ActRpt],[ActRptText],[ActRptString],[ActTeacherName],[ActSupervisor],[ActCategory],[NonSchoolTime], IncludeInDDK, Activity_MainName, Activity_SecondaryName FROM [Activities] JOIN Activities_Categories ON ActCategoryID=Activities_CategoryID WHERE  ActTmSynd LIKE '%" & Replace(CurrentClass, "'", "''") & "%'"
                    Dim SqlRes2 As DataTable = RunSqlAccessR(Sql, -10, 0)

                    For Each row As DataRow In SqlRes2.Rows
                        ' row comes from SqlRes2 itself, so this count is at least one. Every
                        ' returned ActivityID is therefore appended to ClassActivityIDs, which
                        ' stays Nothing only when the query returns no rows.
                        Dim HasActivity = (From sqlRes In SqlRes2 Where _
                                                    sqlRes!ActivityID = row!ActivityID Select sqlRes).Count > 0
                        If HasActivity Then
                            ' Grows the array by one slot each time: size 1 when it is still
                            ' Nothing, otherwise its current length plus one. The new ID is
                            ' written into the last slot.
                            ReDim Preserve ClassActivityIDs(If(IsNothing(ClassActivityIDs), 0, ClassActivityIDs.Length))
                            ClassActivityIDs(ClassActivityIDs.Length - 1) = row!ActivityID
                        End If
                    Next
                    'If the array is nothing (no activities found), skip the list
                    If IsNothing(ClassActivityIDs) = False Then
                        'For retrieving main and sub activities from sql query
                        Dim lastMainActivity As String = ""
                        Dim lastSubActivity As String = ""
                        Dim lineCount1, lineCount3 As Integer
                        ' The rows are ordered by ActDate, then grouped on the (main name,
                        ' secondary name) pair. Flattening the groups in fromSelect keeps them in
                        ' the order each pair first appears by date, with date order inside each
                        ' group. This clustering is what lets the heading logic below print each
                        ' name once per run.
                        Dim [from] = From sqlRes In SqlRes2 Where ClassActivityIDs.Contains(CInt(sqlRes.Item("ActivityID"))) Order By sqlRes.Item("ActDate")
                        Dim fromGroup = From sqlRes In [from] Group By Activity_MainName = sqlRes("Activity_MainName"), _
                                                                     Activity_SecondaryName = sqlRes("Activity_SecondaryName") Into Group
                        Dim fromSelect = (From ParentGroup In fromGroup, act In ParentGroup.Group Select ActName = act!ActName, _
                             ActDesc = act!ActDesc, ActPeriod = act!ActPeriod, ActDate = act!ActDate, ActTmSynd = act!ActTmSynd, _
                             ActAM = act!ActAM, ActRpt = act!ActRpt, ActRptText = act!ActRptText, ActRptString = act!ActRptString, _
                             ActTeacherName = act!ActTeacherName, ActSupervisor = act!ActSupervisor, _
                             ActCategory = act!ActCategory, NonSchoolTime = act!NonSchoolTime, _
                                Activity_MainName = act!Activity_MainName, Activity_SecondaryName = act!Activity_SecondaryName)


                        ' actCounter is the 1-based position in fromSelect. Rows below
                        ' AllClassActivityCount were printed on an earlier page and are skipped on
                        ' a continuation page.
                        Dim actCounter As Integer = 0
                        For Each row In fromSelect
                            actCounter = actCounter + 1
                            If actCounter >= AllClassActivityCount Then
                                ' The height estimate is the larger of the wrapped line counts for
                                ' the name in W1 and the description in W4. If that many 22-unit
                                ' lines would pass MarginBounds.Height, the row and class
                                ' positions are saved and another page is requested.
                                lineCount0 = NoLines("   - " & row.ActName, W1, e, font12Reg)
                                lineCount0 = Math.Max(lineCount0, NoLines(" - " & row.ActDesc, W4, e, font12Reg))
                                If lineCount0 * 22 + yPos > e.MarginBounds.Height Then
                                    AllClassActivityCount = actCounter
                                    ClassToBePrintedIndx = classCnt
                                    e.HasMorePages = True
                                    Exit Sub
                                End If
                                ' lineCount3 records how many lines a heading drawn in this
                                ' iteration used. It stays 0 when no heading is drawn, and it
                                ' sizes the activity name box further down.
                                lineCount1 = 0
                                lineCount3 = 0
                                ' A main-name heading is drawn only when the main name changes,
                                ' and never for rows whose main name is the literal "Άλλη
                                ' δραστηριότητα". Those rows are printed flat, without headings or
                                ' indent.
                                If (row.Activity_MainName <> "Άλλη δραστηριότητα") And (row.Activity_MainName <> lastMainActivity) Then
                                    lastMainActivity = row.Activity_MainName
                                    xPos = e.MarginBounds.Left
                                    strFormat.Alignment = StringAlignment.Near
                                    lineCount0 = NoLines("   " & row.Activity_MainName, W1, e, font12Reg)
                                    lineCount3 = lineCount0
                                    rect = New RectangleF(xPos, yPos, W1, lineCount0 * 22)
                                    e.Graphics.DrawString("   " & row.Activity_MainName, font12Bold, br, rect, strFormat)
                                    xPos = xPos + rect.Width
                                    yPos = yPos + rect.Height
                                    lineCount1 = rect.Height
                                    lineCount1 = 0
                                End If
                                ' The secondary-name heading works the same way as the main-name
                                ' heading, but with a deeper text indent. It is compared against
                                ' lastSubActivity, so it is drawn whenever the secondary name
                                ' differs from the previous row's.
                                If (row.Activity_MainName <> "Άλλη δραστηριότητα") And (row.Activity_SecondaryName <> lastSubActivity) Then
                                    lastSubActivity = row.Activity_SecondaryName
                                    xPos = e.MarginBounds.Left
                                    strFormat.Alignment = StringAlignment.Near
                                    lineCount0 = NoLines("   " & row.Activity_SecondaryName, W1, e, font12Reg)
                                    lineCount3 = lineCount0
                                    rect = New RectangleF(xPos, yPos, W1, lineCount0 * 22)
                                    e.Graphics.DrawString("      " & row.Activity_SecondaryName, font12Bold, br, rect, strFormat)
                                    xPos = xPos + rect.Width
                                    yPos = yPos + rect.Height
                                    lineCount1 = rect.Height
                                    lineCount1 = 0
                                End If
                                xPos = e.MarginBounds.Left
                                strFormat.Alignment = StringAlignment.Near
                                rect = New RectangleF(xPos, yPos, e.MarginBounds.Width, 22)
                                ' Grouped rows get a 30-unit indent, so the name column shrinks to
                                ' W1 - 30 while its border still spans the full W1. Rows with the
                                ' "Άλλη δραστηριότητα" main name use the full W1 with no indent.
                                If row.Activity_MainName <> "Άλλη δραστηριότητα" Then
                                    rect = New RectangleF(xPos, yPos, 30, 22)
                                    xPos = xPos + rect.Width
                                    lineCount0 = NoLines("   - " & row.ActName, W1 - 30, e, font12Reg)
                                    lineCount0 = Math.Max(lineCount0, NoLines(" - " & row.ActDesc, W4, e, font12Reg))
                                    ' The name box height comes from lineCount3. With no heading,
                                    ' 0 becomes lineCount0 (for example 2 lines). With a 1-line
                                    ' heading and a 3-line row, it becomes 3 - 1 = 2. If the
                                    ' heading was taller than the row needs, the heading's count
                                    ' is kept.
                                    If lineCount3 < lineCount0 Then lineCount3 = lineCount0 - lineCount3
                                    rect = New RectangleF(xPos, yPos, W1 - 30, lineCount3 * 22)
                                    e.Graphics.DrawString("   - " & row.ActName, font12Reg, br, rect, strFormat)

                                    rect = New RectangleF(xPos, yPos, W1 - 30, lineCount0 * 22)
                                    e.Graphics.DrawRectangle(Pens.Black, rect.X - 30, rect.Y - lineCount1, rect.Width + 30, rect.Height)
                                Else
                                    lineCount0 = NoLines("   - " & row.ActName, W1, e, font12Reg)
                                    lineCount0 = Math.Max(lineCount0, NoLines(" - " & row.ActDesc, W4, e, font12Reg))
                                    rect = New RectangleF(xPos, yPos, W1, lineCount0 * 22)
                                    e.Graphics.DrawString("   - " & row.ActName, font12Reg, br, rect, strFormat)
                                    e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
                                End If
                                xPos = xPos + rect.Width
                                yPos = yPos - lineCount1
                                ' The date column is split into a 60-unit weekday part and a W2 -
                                ' 60 part for the full date. A single border is drawn around the
                                ' whole W2 cell.
                                rect = New RectangleF(xPos, yPos, W2, lineCount0 * 22)
                                e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
                                rect = New RectangleF(xPos, yPos, 60, lineCount0 * 22)
                                ' Only the first 10 characters of ActDate are converted with
                                ' CDate. "ddd." prints the abbreviated weekday name in the current
                                ' culture.
                                e.Graphics.DrawString(" - " & CDate(Strings.Left(row.ActDate, 10)).ToString("ddd."), font12Reg, br, rect, strFormat)
                                xPos = xPos + rect.Width

                                rect = New RectangleF(xPos, yPos, W2 - 60, lineCount0 * 22)
                                e.Graphics.DrawString(" " & CDate(Strings.Left(row.ActDate, 10)).ToString("dd/MM/yyyy"), font12Reg, br, rect, strFormat)
                                xPos = xPos + rect.Width

                                rect = New RectangleF(xPos, yPos, W3, lineCount0 * 22)
                                e.Graphics.DrawString(" - " & row.ActSupervisor, font12Reg, br, rect, strFormat)
                                e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
                                xPos = xPos + rect.Width

                                ' The description cell's height is the larger of the row height
                                ' and the description's own wrapped line count, so the text fits
                                ' its bordered box.
                                lineCount0 = Math.Max(lineCount0, NoLines(" - " & row.ActDesc, W4, e, font12Reg))
                                rect = New RectangleF(xPos, yPos, W4, lineCount0 * 22)
                                e.Graphics.DrawString(" - " & row.ActDesc, font12Reg, br, rect, strFormat)
                                e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
                                xPos = xPos + rect.Width
                                xPos = xPos + rect.Width

                                ' The cursor moves down by the height of the description cell,
                                ' which ends the row.
                                yPos = yPos + rect.Height
                            End If
                        Next
                    End If
                    ' After the class table, the page always ends and the next call takes the
                    ' student branch for the same class, because classCnt still meets
                    ' ClassToBePrintedIndx. The student listing therefore always starts on a fresh
                    ' page, even when the class had no activities.
                    PrintingClass = False
                    e.HasMorePages = True
                    Exit Sub
                End If
                If PrintingClass = False Then
                    ' The class activity IDs are collected again with the same LIKE query as the
                    ' class branch, because that array was local to the other branch. Here it is
                    ' used to limit each student's activities to the class's activities.
                    Dim ClassActivityIDs() As Integer
                    ClassActivityIDs = Nothing
                    Sql = "SELECT [ActivityID], [ActName],[ActDesc],[ActPeriod],[ActDate],[ActTmSynd],[ActAM],[ActRpt],[ActRptText],[ActRptString],[ActTeacherName],[ActSupervisor],[ActCategory],[NonSchoolTime], IncludeInDDK, Activity_MainName, Activity_SecondaryName FROM [Activities] JOIN Activities_Categories ON ActCategoryID=Activities_CategoryID WHERE  ActTmSynd LIKE '%" & Replace(CurrentClass, "'", "''") & "%'"
                    Dim sqlRes2 As DataTable = RunSqlAccessR(Sql, -10, 0)

                    For Each row As DataRow In sqlRes2.Rows
                        Dim HasActivity = (From sqlRes In sqlRes2 Where sqlRes!ActivityID = row!ActivityID Select sqlRes).Count > 0

                        If HasActivity Then
                            ReDim Preserve ClassActivityIDs(If(IsNothing(ClassActivityIDs), 0, ClassActivityIDs.Length))
                            ClassActivityIDs(ClassActivityIDs.Length - 1) = row.Item("ActivityID")
                        End If
                    Next

                    'first print a title like "Δραστηριότητες μαθητών του τμήματος"
                    xPos = e.MarginBounds.Left
                    strFormat.Alignment = StringAlignment.Center
                    rect = New RectangleF(xPos, yPos, e.MarginBounds.Width, 22)
                    ' The title and subtitle are drawn on every student page, including
                    ' continuation pages, because no resume index skips them.
                    e.Graphics.DrawString("ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ ΜΑΘΗΤΩΝ ΤΜΗΜΑΤΟΣ: " & CurrentClass, font14BoldU, br, rect, strFormat)
                    xPos = xPos + rect.Width
                    yPos = yPos + rect.Height

                    'print also a sub-title "Δραστηριότητες στις οποίες συμμετείχαν ατομικά οι μαθητές" 
                    xPos = e.MarginBounds.Left
                    strFormat.Alignment = StringAlignment.Near
                    rect = New RectangleF(xPos, yPos, e.MarginBounds.Width, 22)
                    e.Graphics.DrawString("Δραστηριότητες στις οποίες συμμετείχαν ατομικά οι μαθητές:", font12BoldU, br, rect, strFormat)
                    xPos = xPos + rect.Width
                    yPos = yPos + rect.Height

                    ' Only students whose Class equals CurrentClass exactly are listed, sorted by
                    ' last name, first name, then AM. studentCount is each student's 1-based
                    ' position in that order.
                    Sql = "SELECT AM, LastName, FirstName FROM Students WHERE Class='" & Replace(CurrentClass, "'", "''") & "' ORDER BY LastName, FirstName, AM"
                    Dim studentsRes As DataTable = RunSqlAccessR(Sql, -10, 0)
                    Dim studentCount As Integer = 0
                    For Each kvp2 As DataRow In studentsRes.Rows
                        Dim strAM As String

                        studentCount = studentCount + 1
                        ' Students before StudentToPrintIndx were finished on earlier pages. A
                        ' student who was cut off mid-listing is redrawn from their name row, with
                        ' their headings and table header repeated.
                        If studentCount >= StudentToPrintIndx Then
                            strAM = kvp2!AM
                            ' Selects the activities this student attended (actAbscent = 0) that
                            ' are marked IncludeInDDK = 1, together with their DDKGrade and
                            ' category names. strAM is inserted into the SQL unquoted.
                            Sql = "SELECT [ActivityID], [ActName],[ActDesc],[ActPeriod],[ActDate],[ActTmSynd],[ActAM],[ActRpt],[ActRptText],[ActRptString],[ActTeacherName],[ActSupervisor],[ActCategory],[NonSchoolTime], Activities.DDKGrade, IncludeInDDK, Activity_MainName, Activity_SecondaryName FROM [Activities] JOIN Activities_Categories ON ActCategoryID=Activities_CategoryID WHERE  [ActivityID] IN (SELECT [ActivityID] FROM Activities_ActAM WHERE actAbscent=0 AND  ActAM=" & strAM & " AND IncludeInDDK=1)"
                            dt = RunSqlAccessR(Sql, -10, 0)

                            ' The default selection keeps only activities with DDKGrade above
                            ' zero, ordered by date and grouped by ActCategory. t2 then flattens
                            ' the groups back into one row sequence.
                            Dim GroupMainActivity = From sqlRes In dt Where sqlRes!DDKGrade > 0 Order By sqlRes.Item("ActDate") _
                                                    Group By ActCategory = sqlRes.Item("ActCategory") Into Group

                            Dim t2 = From a In GroupMainActivity, g In a.Group Select ActName = g!ActName, _
                                        ActDesc = g!ActDesc, _
                                        ActPeriod = g!ActPeriod, _
                                        ActDate = g!ActDate, _
                                        ActTmSynd = g!ActTmSynd, _
                                        ActAM = g!ActAM, _
                                        ActRpt = g!ActRpt, _
                                        ActRptText = g!ActRptText, _
                                        ActRptString = g!ActRptString, _
                                        ActTeacherName = g!ActTeacherName, _
                                        ActSupervisor = g!ActSupervisor, _
                                        ActCategory = g!ActCategory, _
                                        NonSchoolTime = g!NonSchoolTime, _
                                        DDKGrade = g!DDKGrade, _
                                        Activity_MainName = g!Activity_MainName, _
                                        Activity_SecondaryName = g!Activity_SecondaryName
                            ' When the class has activities, t2 is replaced by the student's
                            ' activities whose IDs are in ClassActivityIDs. This selection has no
                            ' DDKGrade filter. The DDKGrade > 0 selection is used only when the
                            ' class itself has no activities.
                            If IsNothing(ClassActivityIDs) = False Then
                                Dim GroupMainActivity2 = From sqlRes In dt Where ClassActivityIDs.Contains(CInt(sqlRes.Item("ActivityID"))) Order By sqlRes.Item("ActDate") _
                                                         Group By ActCategory = sqlRes.Item("ActCategory") Into Group
                                t2 = From a In GroupMainActivity2, g In a.Group Select ActName = g!ActName, _
                                        ActDesc = g!ActDesc, _
                                        ActPeriod = g!ActPeriod, _
                                        ActDate = g!ActDate, _
                                        ActTmSynd = g!ActTmSynd, _
                                        ActAM = g!ActAM, _
                                        ActRpt = g!ActRpt, _
                                        ActRptText = g!ActRptText, _
                                        ActRptString = g!ActRptString, _
                                        ActTeacherName = g!ActTeacherName, _
                                        ActSupervisor = g!ActSupervisor, _
                                        ActCategory = g!ActCategory, _
                                        NonSchoolTime = g!NonSchoolTime, _
                                        DDKGrade = g!DDKGrade, _
                                        Activity_MainName = g!Activity_MainName, _
                                        Activity_SecondaryName = g!Activity_SecondaryName
                            End If
                            ' The student's name row needs 22 units. If that does not fit, the
                            ' page ends and the next page starts again at this student.
                            If 22 + yPos > e.MarginBounds.Height Then
                                e.HasMorePages = True
                                StudentToPrintIndx = studentCount
                                Exit Sub
                            End If

                            ' The student row has three fixed cells: AM (50), last name (200) and
                            ' first name (200). The summary text follows at the cursor.
                            xPos = e.MarginBounds.Left
                            strFormat.Alignment = StringAlignment.Near
                            rect = New RectangleF(xPos, yPos, 50, 22)
                            e.Graphics.DrawString(kvp2!AM, font12Reg, br, rect, strFormat)
                            xPos = xPos + rect.Width
                            rect = New RectangleF(xPos, yPos, 200, 22)
                            e.Graphics.DrawString(kvp2!LastName, font12Reg, br, rect, strFormat)
                            xPos = xPos + rect.Width
                            rect = New RectangleF(xPos, yPos, 200, 22)
                            e.Graphics.DrawString(kvp2!FirstName, font12Reg, br, rect, strFormat)
                            xPos = xPos + rect.Width

                            ' t2 is a deferred query, so each Count call runs it again over dt.
                            ' The summary line shows either a no-activities note or the number of
                            ' activities found.
                            If t2.Count = 0 Then
                                rect = New RectangleF(xPos, yPos, 500, 22)
                                e.Graphics.DrawString("(Δεν υπάρχουν δραστηριότητες.)", font12Reg, br, rect, strFormat)
                                yPos = yPos + rect.Height
                            Else
                                rect = New RectangleF(xPos, yPos, 500, 22)
                                e.Graphics.DrawString("(Ο μαθητής/τρια συμμετέχει σε " & t2.Count & " δραστηριότητες.)", font12Reg, br, rect, strFormat)
                                yPos = yPos + rect.Height
                                Dim counter As Integer
                                counter = 0
                                ' Main names are listed once each, in sorted order. counter is the
                                ' 1-based position among them, and main names below
                                ' Activity_MainNameIndx are skipped on a continuation page.
                                For Each a1 In (From a In t2.AsEnumerable Order By a.Activity_MainName Select (a.Activity_MainName)).Distinct
                                    counter = counter + 1
                                    If counter >= Activity_MainNameIndx Then
                                        strFormat.Alignment = StringAlignment.Near
                                        xPos = e.MarginBounds.Left
                                        rect = New RectangleF(xPos, yPos, 50, 22)
                                        xPos = xPos + rect.Width
                                        rect = New RectangleF(xPos, yPos, e.MarginBounds.Width - xPos, 22)
                                        e.Graphics.DrawString(a1, font12Bold, br, rect, strFormat)
                                        yPos = yPos + rect.Height

                                        Dim subCounter As Integer = 0
                                        ' Secondary names are taken from t2 rows with the current
                                        ' main name, de-duplicated and sorted. subCounter resumes
                                        ' against Activity_SecondaryNameIndx the same way counter
                                        ' resumes against Activity_MainNameIndx.
                                        For Each a2 In (From a In t2.AsEnumerable Where a.Activity_MainName = a1 Order By a.Activity_SecondaryName Select a.Activity_SecondaryName).Distinct
                                            subCounter = subCounter + 1
                                            If subCounter >= Activity_SecondaryNameIndx Then

                                                ' Every activity detail row has a fixed height of
                                                ' 66, room for three 22-unit text lines. Longer text
                                                ' is cut off with an ellipsis by strFormat.
                                                Dim Wact As Integer = 66

                                                ' actRows selects the t2 rows with the current
                                                ' secondary name in date order. It is rebuilt for
                                                ' each secondary name and is also what decides when
                                                ' ActDetailIndx is reset.
                                                Dim actRows = (From a In t2.AsEnumerable Where a.Activity_SecondaryName = a2 Order By a.ActDate Select ActName = a.ActName, _
                                  ActDesc = a.ActDesc, _
                                  ActPeriod = a.ActPeriod, _
                                  ActDate = a.ActDate, _
                                  ActTmSynd = a.ActTmSynd, _
                                  ActAM = a.ActAM, _
                                  ActRpt = a.ActRpt, _
                                  ActRptText = a.ActRptText, _
                                  ActRptString = a.ActRptString, _
                                  ActTeacherName = a.ActTeacherName, _
                                  ActSupervisor = a.ActSupervisor, _
                                  ActCategory = a.ActCategory, _
                                  NonSchoolTime = a.NonSchoolTime, _
                                  DDKGrade = a.DDKGrade, _
                                  Activity_MainName = a.Activity_MainName, _
                                  Activity_SecondaryName = a.Activity_SecondaryName).Distinct
                                                strFormat.Alignment = StringAlignment.Near
                                                xPos = e.MarginBounds.Left
                                                rect = New RectangleF(xPos, yPos, 75, 22)
                                                xPos = xPos + rect.Width
                                                rect = New RectangleF(xPos, yPos, e.MarginBounds.Width - xPos, 22)
                                                e.Graphics.DrawString(a2, font12Bold, br, rect, strFormat)
                                                yPos = yPos + rect.Height



                                                Dim W1 As Integer
                                                Dim W2 As Integer
                                                Dim W3 As Integer
                                                Dim W4 As Integer
                                                Dim W5 As Integer
                                                Dim W6 As Integer
                                                ' The table is indented 100 units and has six
                                                ' columns. W6 takes whatever is left, so the columns
                                                ' together fill the margin width exactly. For
                                                ' example, a margin width of 1100 gives W6 = 1100 -
                                                ' 160 - 280 - 185 - 185 - 110 - 100 = 80.
                                                W1 = 160
                                                W2 = 280
                                                W3 = 185
                                                W4 = 185
                                                W5 = 110
                                                W6 = e.MarginBounds.Width - W1 - W2 - W3 - W4 - W5 - 100

                                                xPos = e.MarginBounds.Left
                                                strFormat.Alignment = StringAlignment.Center
                                                strFormat.LineAlignment = StringAlignment.Center
                                                ' This rectangle is only an offset. Nothing is drawn
                                                ' in the 100-unit indent, and the header cells start
                                                ' after it.
                                                rect = New RectangleF(xPos, yPos, 100, 22)
                                                xPos = xPos + rect.Width
                                                rect = New RectangleF(xPos, yPos, W1, 22)
                                                e.Graphics.DrawString("Δραστηριότητα", font12Bold, br, rect, strFormat)
                                                e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
                                                xPos = xPos + rect.Width
                                                rect = New RectangleF(xPos, yPos, W2, 22)
                                                e.Graphics.DrawString("Περιγραφή", font12Bold, br, rect, strFormat)
                                                e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
                                                xPos = xPos + rect.Width
                                                rect = New RectangleF(xPos, yPos, W3, 22)
                                                e.Graphics.DrawString("Καταχωρήθηκε από:", font12Bold, br, rect, strFormat)
                                                e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
                                                xPos = xPos + rect.Width

                                                rect = New RectangleF(xPos, yPos, W4, 22)
                                                e.Graphics.DrawString("Υπ. Καθηγητής", font12Bold, br, rect, strFormat)
                                                e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
                                                xPos = xPos + rect.Width

                                                rect = New RectangleF(xPos, yPos, W5, 22)
                                                e.Graphics.DrawString("Ημερομηνία", font12Bold, br, rect, strFormat)
                                                e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
                                                xPos = xPos + rect.Width

                                                rect = New RectangleF(xPos, yPos, W6, 22)
                                                e.Graphics.DrawString("ΔΔΚ.", font12Bold, br, rect, strFormat)
                                                e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
                                                xPos = xPos + rect.Width
                                                yPos = yPos + rect.Height


                                                strFormat.Alignment = StringAlignment.Near
                                                strFormat.LineAlignment = StringAlignment.Center

                                                ' ActDetailCounted is the 1-based position in
                                                ' actRows, compared with ActDetailIndx so that rows
                                                ' already printed for this secondary name are
                                                ' skipped on a continuation page.
                                                Dim ActDetailCounted As Integer = 0

                                                For Each rowval In actRows
                                                    ActDetailCounted = ActDetailCounted + 1
                                                    If ActDetailCounted >= ActDetailIndx Then
                                                        ' The check reserves one 66-unit row plus a 22-unit
                                                        ' line for the continuation note. On overflow, all
                                                        ' four nested positions are saved so the next page
                                                        ' resumes at this exact row, below repeated student,
                                                        ' heading and table-header rows.
                                                        If (Wact + 22) + yPos > e.MarginBounds.Height Then
                                                            e.HasMorePages = True
                                                            Activity_SecondaryNameIndx = subCounter
                                                            Activity_MainNameIndx = counter
                                                            StudentToPrintIndx = studentCount
                                                            ActDetailIndx = ActDetailCounted
                                                            rect = New RectangleF(xPos, yPos, e.MarginBounds.Width - xPos, 22)
                                                            e.Graphics.DrawString("Συνεχεια στην επόμενη σελίδα...", font12Bold, br, rect, strFormat)
                                                            Exit Sub
                                                        End If
                                                        strFormat.Alignment = StringAlignment.Near
                                                        xPos = e.MarginBounds.Left
                                                        rect = New RectangleF(xPos, yPos, 100, Wact)
                                                        xPos = xPos + rect.Width
                                                        rect = New RectangleF(xPos, yPos, W1, Wact)
                                                        e.Graphics.DrawString(rowval.ActName, font12Reg, br, rect, strFormat)
                                                        e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)

                                                        xPos = xPos + rect.Width
                                                        rect = New RectangleF(xPos, yPos, W2, Wact)
                                                        e.Graphics.DrawString(rowval.ActDesc, font12Reg, br, rect, strFormat)
                                                        e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
                                                        xPos = xPos + rect.Width
                                                        rect = New RectangleF(xPos, yPos, W3, Wact)
                                                        e.Graphics.DrawString(rowval.ActTeacherName, font12Reg, br, rect, strFormat)
                                                        e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
                                                        xPos = xPos + rect.Width
                                                        rect = New RectangleF(xPos, yPos, W4, Wact)
                                                        e.Graphics.DrawString(rowval.ActSupervisor, font12Reg, br, rect, strFormat)
                                                        e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
                                                        xPos = xPos + rect.Width

                                                        strFormat.Alignment = StringAlignment.Center
                                                        rect = New RectangleF(xPos, yPos, W5, Wact)
                                                        ' The date cell shows ActDate as dd/MM/yyyy when
                                                        ' CDate can convert it. Otherwise the raw ToString
                                                        ' text is printed, so a bad date value does not stop
                                                        ' the page.
                                                        Dim strDate As String = rowval.ActDate.ToString
                                                        Try
                                                            strDate = CDate(rowval.ActDate).ToString("dd/MM/yyyy")
                                                        Catch ex As Exception
                                                            strDate = rowval.ActDate.ToString
                                                        End Try
                                                        e.Graphics.DrawString(strDate, font12Reg, br, rect, strFormat)
                                                        e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
                                                        xPos = xPos + rect.Width

                                                        ' DDKGrade is right-aligned in the last column. The
                                                        ' Center alignment set for the date cell is reset to
                                                        ' Near at the start of the next row.
                                                        strFormat.Alignment = StringAlignment.Far
                                                        rect = New RectangleF(xPos, yPos, W6, Wact)
                                                        e.Graphics.DrawString(rowval.DDKGrade, font12Reg, br, rect, strFormat)
                                                        e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
                                                        xPos = xPos + rect.Width

                                                        yPos = yPos + rect.Height
                                                    End If

                                                Next
                                                ' Once every row of this secondary name has been
                                                ' passed in this call, the detail index goes back to
                                                ' 0. Because the loops compare with >=, 0 and 1 both
                                                ' mean "start from the first row".
                                                If actRows.Count = ActDetailCounted Then ActDetailIndx = 0
                                            End If
                                        Next
                                        ' After a main name's secondary groups are finished, the
                                        ' secondary position is cleared so the next main name
                                        ' starts at its first secondary name.
                                        Activity_SecondaryNameIndx = 0
                                    End If
                                Next
                                ' After a student finishes, the nested positions are cleared so
                                ' the next student starts at the first main name, secondary name
                                ' and detail row.
                                Activity_MainNameIndx = 0
                                Activity_SecondaryNameIndx = 0
                                ActDetailIndx = 0

                            End If
                        End If
                    Next
                End If
                ' When CurrentClass is not the last class, every resume value is set for the next
                ' class: the class table comes first, then its first student, first activity and
                ' first detail. A new page is requested. After the last class the loop simply
                ' ends, HasMorePages stays unset, and printing stops.
                If classCnt <> AllClasses.Count Then
                    e.HasMorePages = True
                    ClassToBePrintedIndx = classCnt + 1
                    AllClassActivityCount = 1
                    Activity_MainNameIndx = 0
                    Activity_SecondaryNameIndx = 0
                    ActDetailIndx = 0
                    PrintingClass = True
                    PrintingStudents = False
                    StudentToPrintIndx = 1
                    Exit Sub
                End If
            End If

        Next
        Finally
            ' The fonts and StringFormat are created fresh on every call, so they are disposed on
            ' every exit, including the early returns that end a page.
            font10Reg.Dispose()
            font12Reg.Dispose()
            font12Bold.Dispose()
            font14Bold.Dispose()
            font14BoldU.Dispose()
            font12BoldU.Dispose()
            font12U.Dispose()
            strFormat.Dispose()
        End Try
    End Sub
End Class
