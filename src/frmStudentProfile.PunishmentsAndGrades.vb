' Fills the student profile's absence, punishment and grade views from database queries, and draws
' the grade grid's column headers. dgvAbsence5x_DataSourceChanged shows either that grid or a "no
' entries" label. LoadDgvPunishment binds the student's offences with ofPun_SavedTemp=0 to
' dgvPunishments. It then runs four more queries whose punishment texts are parsed into totals of
' suspension days and periods, plain and "με αναστολή", and lays the four total labels out left to
' right starting after Label3. LoadGrades reads the grade-choice key from Settings to fill six
' legend label pairs, then builds one column per current subject of the student's grade comments
' and binds the merged table to dgvOverview, whose tall header row dgvOverview_CellPainting fills
' with rotated text.
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Melvirel.MyModule

Partial Public Class frmStudentProfile
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shown only when dgvAbsence5x has no rows; the grid and this label are always toggled as
    ''' opposites.
    ''' </summary>
    Friend WithEvents lblNo5xMessage As System.Windows.Forms.Label
    Friend WithEvents dgvPunishments As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Label3's right edge is where the first suspension total label is placed.
    ''' </summary>
    Friend WithEvents Label3 As System.Windows.Forms.Label
    ''' <summary>
    ''' The four total labels are filled by LoadDgvPunishment, each placed at the right edge of the
    ''' one before it.
    ''' </summary>
    Friend WithEvents lblTotalSuspensionPeriodsAnastolh As System.Windows.Forms.Label
    Friend WithEvents lblTotalSuspensionAnastolh As System.Windows.Forms.Label
    Friend WithEvents lblTotalSuspensionPeriods As System.Windows.Forms.Label
    Friend WithEvents lblTotalSuspension As System.Windows.Forms.Label
    Friend WithEvents dgvOverview As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Made visible by LoadGrades when the student has grade entries dated at least two months
    ''' before the server date.
    ''' </summary>
    Friend WithEvents lblOldEntries As System.Windows.Forms.Label
    ''' <summary>
    ''' Label12 and Label34 to Label44 form six legend pairs filled by LoadGrades: Label44, 42, 40,
    ''' 38, 36, 34 take the grade-choice keys and Label43, 41, 39, 37, 35, 12 take the matching
    ''' texts, in that order.
    ''' </summary>
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label

''' <summary>
''' Runs on every rebind, so the message and grid track whether the new source has any rows.
''' </summary>
Private Sub dgvAbsence5x_DataSourceChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvAbsence5x.DataSourceChanged
    Me.dgvAbsence5x.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
    If Me.dgvAbsence5x.RowCount > 0 Then
        Me.lblNo5xMessage.Visible = False
    Else
        Me.lblNo5xMessage.Visible = True
    End If
    Me.dgvAbsence5x.Visible = Not Me.lblNo5xMessage.Visible
End Sub

Private Sub LoadDgvPunishment()
    Me.Cursor = Cursors.WaitCursor

    If UserHasRightToSeePunishment() = False Then Exit Sub

    Dim SQLstring As String
    Dim temptable As DataTable

    Dim TotalLeft As Integer = Me.Label3.Left + Me.Label3.Width

    ' Clearing the source first drops the previous columns so the new query's columns are bound
    ' afresh.
    Me.dgvPunishments.DataSource = Nothing
    Dim StudentID As Integer = CInt(Me.StudentID)

    ' The Greek aliases become the column names that the lines below index by string, so changing
    ' an alias needs the same change to those lookups.
    SQLstring = "SELECT OffenceID, ofPun_ContactParents, ofTeacherName AS Καταγγέλλων, ofFiledDate AS [Ημ. Καταχώρησης], OffenceName AS Παράπτωμα, ofDate AS [Ημ. Παραπτώματος], " _
        & "ofLocation AS Τοποθεσία, ofTime AS Ώρα, ofPun_TeacherBD AS [Καθηγητής που επέβαλε ποινή], ofPun_Punishment AS Ποινή, ofPun_ContactMeans [Μέσο επικοινωνίας], " _
        & "ofPun_ContactDate AS [Ημ. Επικοινωνίας], ofPun_ContactTime AS [Ώρα Επικοινωνίας], ofPunDate AS [Ημ. Τιμωρίας] FROM tblOffences_Students Join tblOffences ON OffenceID=of_st_OffenceID " _
        & "WHERE ofStudentID=" & StudentID & " and ofPun_SavedTemp=0 ORDER BY ofDate"
    temptable = RunSqlAccessR(SQLstring, -10, 0)
    Me.dgvPunishments.DataSource = temptable

    Me.dgvPunishments.Columns("OffenceID").Visible = False
    Me.dgvPunishments.Columns("ofPun_ContactParents").Visible = False
    ' Several punishments are stored in one field joined by ";"; "A;B" is shown as "A, B". The
    ' grid is bound, so this rewrites the cell values of temptable.
    For Each r As DataGridViewRow In dgvPunishments.Rows
        r.Cells("Ποινή").Value = Replace(CStr(r.Cells("Ποινή").Value), ";", ", ")
    Next
    ' "dddd" prepends the weekday name, in the current culture.
    Me.dgvPunishments.Columns("Ημ. Καταχώρησης").DefaultCellStyle.Format = "dddd, dd/MM/yyyy"
    Me.dgvPunishments.Columns("Ημ. Παραπτώματος").DefaultCellStyle.Format = "dddd, dd/MM/yyyy"
    Me.dgvPunishments.Columns("Ημ. Επικοινωνίας").DefaultCellStyle.Format = "dddd, dd/MM/yyyy"
    Me.dgvPunishments.Columns("Ημ. Τιμωρίας").DefaultCellStyle.Format = "dddd, dd/MM/yyyy"
    ' Setting these two columns to None before the grid-wide AllCells keeps their fixed widths, so
    ' their long text wraps instead of widening the grid.
    Me.dgvPunishments.Columns("Παράπτωμα").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
    Me.dgvPunishments.Columns("Παράπτωμα").Width = 300
    Me.dgvPunishments.Columns("Ποινή").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
    Me.dgvPunishments.Columns("Ποινή").Width = 200

    Me.dgvPunishments.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

    Me.dgvPunishments.Columns("Παράπτωμα").DefaultCellStyle.WrapMode = DataGridViewTriState.True
    Me.dgvPunishments.Columns("Ποινή").DefaultCellStyle.WrapMode = DataGridViewTriState.True
    ' Header and row heights are recomputed after wrapping is turned on, so wrapped text shows in
    ' full.
    Me.dgvPunishments.AutoResizeColumnHeadersHeight()
    Me.dgvPunishments.AutoResizeRows()

    Dim totalSuspension As Integer
    totalSuspension = 0
    ' The LIKE patterns match a days punishment that ends the field or is followed by ";". A field
    ' like "1 μέρα αποβολή με αναστολή" does not end in "μέρα αποβολή", so it is not picked up by
    ' the end-of-field pattern.
    SQLstring = "SELECT ofPun_Punishment FROM tblOffences_Students WHERE ofStudentID=" & StudentID _
    & " AND ofPun_SavedTemp=0 AND (ofPun_Punishment Like '%μέρα αποβολή' OR ofPun_Punishment Like '%μέρες αποβολή' OR " _
    & "ofPun_Punishment Like '%μέρα αποβολή;%' OR ofPun_Punishment Like '%μέρες αποβολή;%')"

    temptable = RunSqlAccessR(SQLstring, -10, 0)
    For Each row As DataRow In temptable.Rows
        Dim punishments() As String = Split(CStr(row("ofPun_Punishment")), ";")
        For Each pun As String In punishments
            ' Each segment is re-tested because a matching row can also hold other punishments,
            ' and segments with "με αναστολή" are counted by the third query instead.
            If (pun.Contains("μέρα αποβολή") Or pun.Contains("μέρες αποβολή")) AndAlso Not pun.Contains("με αναστολή") Then
                Try
                    Dim pos As Integer
                    ' Worked example: for "3 μέρες αποβολή", InStr returns 2 (1-based), Left gives
                    ' "3 ", and CInt gives 3. A segment whose text before the first space is not a
                    ' number throws, and the empty Catch skips it, adding nothing.
                    pos = InStr(pun, " ")
                    Dim SuspensionDays As Integer = CInt(Strings.Left(pun, pos))
                    totalSuspension += SuspensionDays
                Catch ex As Exception
                End Try
            End If
        Next
    Next

    ' Each total label starts where the previous one ends, and TotalLeft is advanced to this
    ' label's right edge for the next one.
    lblTotalSuspension.Left = TotalLeft
    lblTotalSuspension.Text = totalSuspension & " μέρες αποβολή"
    TotalLeft = lblTotalSuspension.Left + lblTotalSuspension.Width

    Dim totalSuspensionPeriods As Integer
    totalSuspensionPeriods = 0
    ' Same scheme as the days total, counting "περίοδος/περίοδοι αποβολή" segments without "με
    ' αναστολή".
    SQLstring = "SELECT ofPun_Punishment FROM tblOffences_Students WHERE ofStudentID=" & StudentID _
    & " AND ofPun_SavedTemp=0 AND (ofPun_Punishment Like '%περίοδος αποβολή' OR ofPun_Punishment Like '%περίοδοι αποβολή' OR " _
    & "ofPun_Punishment Like '%περίοδος αποβολή;%' OR ofPun_Punishment Like '%περίοδοι αποβολή;%')"

    temptable = RunSqlAccessR(SQLstring, -10, 0)
    For Each row As DataRow In temptable.Rows
        Dim punishments() As String = Split(CStr(row("ofPun_Punishment")), ";")
        For Each pun As String In punishments
            If (pun.Contains("περίοδος αποβολή") Or pun.Contains("περίοδοι αποβολή")) AndAlso Not pun.Contains("με αναστολή") Then
                Dim pos As Integer
                pos = InStr(pun, " ")
                ' Unlike the days loop there is no Try here, so a segment whose prefix is not
                ' numeric raises an exception out of the method.
                Dim SuspensionDays As Integer = CInt(Strings.Left(pun, pos))
                totalSuspensionPeriods += SuspensionDays
            End If
        Next
    Next

    lblTotalSuspensionPeriods.Left = TotalLeft
    lblTotalSuspensionPeriods.Text = totalSuspensionPeriods & " περίοδοι αποβολή"
    TotalLeft = lblTotalSuspensionPeriods.Left + lblTotalSuspensionPeriods.Width

    Dim totalSuspensionAnastolh As Integer
    totalSuspensionAnastolh = 0
    ' These patterns require "με αναστολή" directly after the days phrase, and the loop tests for
    ' the same full phrase, so no exclusion check is needed.
    SQLstring = "SELECT ofPun_Punishment FROM tblOffences_Students WHERE ofStudentID=" & StudentID _
    & " AND ofPun_SavedTemp=0 AND (ofPun_Punishment Like '%μέρα αποβολή με αναστολή' OR ofPun_Punishment Like '%μέρες αποβολή με αναστολή' OR " _
    & "ofPun_Punishment Like '%μέρα αποβολή με αναστολή;%' OR ofPun_Punishment Like '%μέρες αποβολή με αναστολή;%')"

    temptable = RunSqlAccessR(SQLstring, -10, 0)
    For Each row As DataRow In temptable.Rows
        Dim punishments() As String = Split(CStr(row("ofPun_Punishment")), ";")
        For Each pun As String In punishments
            If pun.Contains("μέρα αποβολή με αναστολή") Or pun.Contains("μέρες αποβολή με αναστολή") Then
                Dim pos As Integer
                pos = InStr(pun, " ")
                Dim SuspensionDays As Integer = CInt(Strings.Left(pun, pos))
                totalSuspensionAnastolh += SuspensionDays
            End If
        Next
    Next

    lblTotalSuspensionAnastolh.Left = TotalLeft
    lblTotalSuspensionAnastolh.Text = totalSuspensionAnastolh & " μέρες αποβολή με αναστολή"
    TotalLeft = lblTotalSuspensionAnastolh.Left + lblTotalSuspensionAnastolh.Width

    Dim totalSuspensionPeriodsAnastolh As Integer
    totalSuspensionPeriodsAnastolh = 0
    ' Suspended periods, parsed the same way as suspended days.
    SQLstring = "SELECT ofPun_Punishment FROM tblOffences_Students WHERE ofStudentID=" & StudentID _
    & " AND ofPun_SavedTemp=0 AND (ofPun_Punishment Like '%περίοδος αποβολή με αναστολή' OR ofPun_Punishment Like '%περίοδοι αποβολή με αναστολή' OR " _
    & "ofPun_Punishment Like '%περίοδος αποβολή με αναστολή;%' OR ofPun_Punishment Like '%περίοδοι αποβολή με αναστολή;%')"

    temptable = RunSqlAccessR(SQLstring, -10, 0)
    For Each row As DataRow In temptable.Rows
        Dim punishments() As String = Split(CStr(row("ofPun_Punishment")), ";")
        For Each pun As String In punishments
            If pun.Contains("περίοδος αποβολή με αναστολή") Or pun.Contains("περίοδοι αποβολή με αναστολή") Then
                Dim pos As Integer
                pos = InStr(pun, " ")
                Dim SuspensionDays As Integer = CInt(Strings.Left(pun, pos))
                totalSuspensionPeriodsAnastolh += SuspensionDays
            End If
        Next
    Next

    lblTotalSuspensionPeriodsAnastolh.Left = TotalLeft
    lblTotalSuspensionPeriodsAnastolh.Text = totalSuspensionPeriodsAnastolh & " περίοδοι αποβολή με αναστολή"
    TotalLeft = lblTotalSuspensionPeriodsAnastolh.Left + lblTotalSuspensionPeriodsAnastolh.Width
    Me.Cursor = Cursors.Default
End Sub

''' <summary>
''' Returns True unconditionally, so the check in LoadDgvPunishment never stops the load.
''' </summary>
Private Function UserHasRightToSeePunishment() As Boolean
Return True

End Function

Private Sub LoadGrades()
    Me.Cursor = Cursors.WaitCursor
    Dim dtCurrentSubjects As DataTable

    Dim dtJannualGrades As New DataTable

    ' The two arrays are matched by position: labels(i) gets a grade-choice key and labelTexts(i)
    ' gets its text.
    Dim labels As Label() = {Label44, Label42, Label40, Label38, Label36, Label34}
    Dim labelTexts As Label() = {Label43, Label41, Label39, Label37, Label35, Label12}

    Dim SQLstring As String

    ' παίρνει το Grade Choice του σχολείου στο οποίο είμαστε
    Dim Index As Integer = 2
    Dim dtTemp As DataTable
    ' Starts at 0 and counts the legend pairs filled so far.
    Dim labelIndex As Integer

    SQLstring = ("SELECT PO_GradeChoices_Key FROM Settings")

    dtTemp = RunSqlAccessR(SQLstring, -10, 0)
    ' Rows(0) needs Settings to have at least one row; a NULL key keeps the default of 2.
    If Not IsDBNull(dtTemp.Rows(0).Item("PO_GradeChoices_Key")) Then Index = dtTemp.Rows(0).Item("PO_GradeChoices_Key")

    '' get the teachers' grade choices
    For Each TeacherGroup As KeyValuePair(Of Integer, Dictionary(Of String, String)) In PO_GradeChoices
        ' Only the group whose key equals the Settings value fills the legend.
        If TeacherGroup.Key = Index Then
            '' found it, fix the labels & go on
            For Each aa In TeacherGroup.Value
                ' Entries with empty text are skipped, so the filled pairs stay packed at the
                ' front. Only six pairs exist, so at most six non-empty entries can fit.
                If aa.Value <> "" Then
                    labels(labelIndex).Text = aa.Key
                    labelTexts(labelIndex).Text = aa.Value
                    labelIndex += 1
                End If
            Next
        End If
    Next

    '' empty out the rest
    For Count As Integer = labelIndex To 5
        ' Clears any pairs left from a previous load that this group does not fill.
        labels(Count).Text = ""
        labelTexts(Count).Text = ""
    Next

    ' Val reads the leading number of StudentID and yields 0 when there is none.
    Dim NumericStudentID As Integer = CInt(Val(Me.StudentID))

    '' now show the data
    ' δες ποια είναι τα τρέχοντα μαθήματα
    SQLstring = "Select DISTINCT [Subject] FROM [TimeTable] WHERE TmSynd IN (SELECT DISTINCT Choice AS Επιλογή " _
& "FROM StudentChoices WHERE StudentID =" & NumericStudentID _
& " UNION " _
& "SELECT DISTINCT Class AS Επιλογή FROM Students WHERE StudentID = " & NumericStudentID _
& ") ORDER BY Subject"

    ' The current subjects are the distinct TimeTable subjects whose TmSynd is one of the
    ' student's choices or the student's class.
    dtCurrentSubjects = RunSqlAccessR(SQLstring, -10, 0)

    ' GradeComment joins the first two characters of the grade and the first three of the comment;
    ' e.g. grade "17.5" with comment "Good" gives "17 - Goo".
    SQLstring = "SELECT DISTINCT [POStudentID] AS StudentID, LEFT([POGrade],2) + ' - ' + LEFT([POComments],3) AS GradeComment,  POSubject" _
       & " FROM [tblPO] " _
       & " WHERE PODate<='" & GetDateTimeFromSQLServer.AddMonths(-2).ToString("yyyy/MM/dd") & "'" _
        & " AND POStudentID = " & NumericStudentID

    ' αυτό το τεστ είναι για να επιβεβαιώσω (αν έκατσα να το βλέπω) ότι έχουμε ήδη βαθμολογίες...>
    If RunSqlAccessR(SQLstring, -10, 0).Rows.Count > 0 Then
        Me.lblOldEntries.Visible = True
    Else
        Me.lblOldEntries.Visible = False
    End If

    ' DISTINCT collapses repeated identical grade comments for the same subject.
    SQLstring = "SELECT DISTINCT [POStudentID] AS StudentID, LEFT([POGrade],2) + ' - ' + LEFT([POComments],3) AS GradeComment,  POSubject" _
       & " FROM [tblPO] " _
        & " WHERE POStudentID = " & NumericStudentID
    ' παίρνει όλα τα grades του μαθητή
    ' είναι ελαφρά λαθεμένο αυτό γιατί δεν διαφοροποιεί κλάσεις και ομάδες. θα υπάρχει σύγχυση.

    Dim dtOneGrade As DataTable
    Dim dtPreviousData As DataTable

    dtPreviousData = RunSqlAccessR(SQLstring, -10, 0)

    For Each row1 As DataRow In dtCurrentSubjects.Rows
        ' Filters the student's grade rows down to the current subject.
        Dim aa = From sTemp In dtPreviousData
                 Where sTemp("POSubject") = row1("Subject")
                        Select StudentID = sTemp("StudentID"), GradeComment = sTemp("GradeComment")

        ' για κάθε μάθημα που παίρνει φτιάχνει ένα data table
        dtOneGrade = New DataTable
        ' The second column is named after the subject, so merging the per-subject tables gives
        ' one column per subject.
        dtOneGrade.Columns.Add("StudentID", Type.GetType("System.Int32"))
        dtOneGrade.Columns.Add(CStr(row1("Subject")), Type.GetType("System.String"))

        Dim newRow As DataRow

        For Each singleRow In aa
            ' All rows share this student's ID, so the first grade creates the row and later ones
            ' are appended; "17 - Goo" then "15 - Fai" gives "17 - Goo, 15 - Fai".
            Dim existing() As DataRow = dtOneGrade.Select("StudentID = " & CInt(singleRow.StudentID))
            If existing.Length > 0 Then
                existing(0).Item(row1("Subject")) = Convert.ToString(existing(0).Item(row1("Subject"))) & ", " & Convert.ToString(singleRow.GradeComment)
            Else
                newRow = dtOneGrade.NewRow
                newRow.Item("StudentID") = singleRow.StudentID
                newRow.Item(row1("Subject")) = singleRow.GradeComment
                dtOneGrade.Rows.Add(newRow)
            End If
        Next

        ' A primary key on StudentID is set before merging so Merge can match rows by StudentID.
        dtOneGrade.PrimaryKey = New DataColumn() {dtOneGrade.Columns("StudentID")}

        dtJannualGrades.Merge(dtOneGrade)

    Next

    dgvOverview.DataSource = Nothing
    dgvOverview.DataSource = dtJannualGrades

    Dim rowCount As Integer = 0

    ' Example: rows (5, Math "17 - Goo", Bio empty) and (5, Math empty, Bio "14 - Goo") become (5,
    ' "17 - Goo", "14 - Goo"). The outer bound stops one row before the end because each pass
    ' reads row rowCount + 1.
    While rowCount < dgvOverview.RowCount - 1
        ' Adjacent rows with the same StudentID are collapsed into one. Empty cells in the upper row are
        ' filled from the lower row, and the lower row is then removed.
        While dgvOverview.Item("StudentID", rowCount).Value = dgvOverview.Item("StudentID", rowCount + 1).Value

            ' Only the columns after StudentID are merged. The identifying column before them stays as
            ' it is.
            For Columns As Integer = dgvOverview.Columns("StudentID").Index + 1 To dgvOverview.Columns.Count - 1 ' τα Α.Μ. και Ονοματεπώνυμο είναι σταθερά
                ' A DBNull or empty upper cell takes the lower row's value, and a non-empty upper
                ' value is kept.
                If IsDBNull(dgvOverview.Item(Columns, rowCount).Value) OrElse dgvOverview.Item(Columns, rowCount).Value = "" Then
                    dgvOverview.Item(Columns, rowCount).Value = dgvOverview.Item(Columns, rowCount + 1).Value
                End If
            Next Columns

            dgvOverview.Rows.RemoveAt(rowCount + 1)
            ' Once the current row is the last one there is no lower row to compare, so the inner
            ' loop must stop here.
            If rowCount = dgvOverview.RowCount - 1 Then Exit While

        End While
        rowCount += 1
    End While

    If dgvOverview.Columns.Contains("StudentID") Then
        dgvOverview.Columns.Item("StudentID").Visible = False
    End If

    For Each column As DataGridViewColumn In dgvOverview.Columns
        ' Disabling sorting keeps row order fixed, so clicking a header never reorders rows.
        column.Width = 73
        column.SortMode = DataGridViewColumnSortMode.NotSortable
    Next

    If dgvOverview.Columns.Count > 0 Then
        dgvOverview.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.EnableResizing
        ' The 200-pixel header row gives room for the subject names that dgvOverview_CellPainting
        ' draws vertically.
        dgvOverview.ColumnHeadersHeight = 200
    Else
        dgvOverview.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
    End If

    Me.Cursor = Cursors.Default
End Sub

Private Sub dgvOverview_CellPainting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvOverview.CellPainting
    ' RowIndex -1 selects the header row, so only header cells are custom-drawn and data cells
    ' paint normally.
    If e.RowIndex = -1 Then
        ' Width and height are swapped because the text is laid out in the rotated frame, where
        ' the cell's height runs along the text.
        Dim out As RectangleF = New RectangleF(0, 0, e.CellBounds.Height, CSng(e.CellBounds.Width))

        e.PaintBackground(e.CellBounds, True)

        ' Moving the origin to the cell's bottom-left and rotating by 270 makes text run
        ' bottom-to-top from that corner. Near alignment starts it at the cell bottom, and Center
        ' centres it across the column width.
        e.Graphics.TranslateTransform(e.CellBounds.Left, CSng(e.CellBounds.Bottom))

        e.Graphics.RotateTransform(270)

        ' LineLimit draws only lines that fit completely in the rectangle.
        Using format As StringFormat = New StringFormat(StringFormatFlags.LineLimit)
            format.Alignment = StringAlignment.Near
            format.LineAlignment = StringAlignment.Center

            e.Graphics.DrawString(CStr(e.FormattedValue), e.CellStyle.Font, Brushes.Black, out, format)
        End Using

        ' Resetting the transform keeps later cells from being drawn rotated or offset.
        e.Graphics.ResetTransform()

        ' Marking the event handled stops the grid from painting its own horizontal header text
        ' over this one.
        e.Handled = True
    End If
End Sub

End Class
