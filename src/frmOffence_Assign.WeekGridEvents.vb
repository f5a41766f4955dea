' Shows a Monday-to-Friday week of lesson periods in dgvWeek and lets the user place the selected
' pedagogical measure from dgvPunishments onto it. The date pickers drive the grid: dtpFrom is
' pulled back to a Monday, dtpTo follows four days later, and ShowWeek reloads the week. After
' each rebind, the cell colours are cached in dgvwk_Back_coulours. RestoreOriginalColor repaints
' from that cache, adding brown for periods already stored in Absence_Delay. Hovering computes the
' measure's period count with TotalSuspensionPeriods and paints that many cells violet from the
' hovered cell, and clicking passes the same count to SavePun. Programmatic changes to
' chkSuspended_home detach ChkSuspended_home_CheckedChanged first, so its handler does not
' re-enter the colouring code.
Partial Public Class frmOffence_Assign
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds an empty five-column table for Monday to Friday from dtpFrom onward. The day names
    ''' are fixed, so they are only correct when dtpFrom is a Monday. Each header has the form "name
    ''' - dd/MM/yyyy", which is the shape the tooltip and click handlers split on " - " and
    ''' RestoreOriginalColor splits on spaces.
    ''' </summary>
    Public Function GetTable() As DataTable
        Dim table As New DataTable
        table.Columns.Add("Δευτέρα - " & dtpFrom.Value.ToString("dd/MM/yyyy"), GetType(String))
        table.Columns.Add("Τρίτη - " & dtpFrom.Value.AddDays(1).ToString("dd/MM/yyyy"), GetType(String))
        table.Columns.Add("Τετάρτη - " & dtpFrom.Value.AddDays(2).ToString("dd/MM/yyyy"), GetType(String))
        table.Columns.Add("Πέμπτη - " & dtpFrom.Value.AddDays(3).ToString("dd/MM/yyyy"), GetType(String))
        table.Columns.Add("Παρασκευή - " & dtpFrom.Value.AddDays(4).ToString("dd/MM/yyyy"), GetType(String))

        Return table
    End Function

    ''' <summary>
    ''' Runs after every rebind. The colours are cached only after the column layout is set, and
    ''' RestoreOriginalColor then reads that cache back. This is why colours set by code elsewhere
    ''' persist only if they are written into dgvwk_Back_coulours.
    ''' </summary>
    Private Sub dgvWeek_DataSourceChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvWeek.DataSourceChanged
        'Formats and resizes the dgvWeek grid.
        If dtpTo.Visible = False Then 'only if not list FrmTeachAbsences
            dgvWeek.Columns("StudentID").Visible = False
            dgvWeek.Columns("AM").Width = 50
            dgvWeek.Columns("Επώνυμο").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            dgvWeek.Columns("Όνομα").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells

            FrmLogin.DecideOrario(dtpFrom.Value)

            ' The number of period columns is half the length of FrmLogin.orario once DecideOrario
            ' has run for the week start. For example, a length of 14 gives columns "1η Περ." to
            ' "7η Περ.". Each of those names must exist in the grid, or indexing by name throws.
            Dim prd As Integer = Int(FrmLogin.orario.Length / 2)
            For i As Integer = 1 To prd
                dgvWeek.Columns(i & "η Περ.").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            Next
        End If

        'Get the old color of the cells.
        For Each row As DataGridViewRow In dgvWeek.Rows
            For Each cell As DataGridViewCell In row.Cells
                ' The cache is indexed (column, row), so it must be at least ColumnCount by
                ' RowCount for this assignment to succeed.
                dgvwk_Back_coulours(cell.OwningColumn.Index, row.Index) = cell.Style.BackColor
            Next
        Next
        'Restore original color here
        RestoreOriginalColor()

    End Sub

    ''' <summary>
    ''' With dtpTo enabled, a non-Monday value makes SetDtpToFirstDayOfWeek step dtpFrom back one
    ''' day. That assignment raises this handler again, so the steps repeat until Monday is reached,
    ''' and ShowWeek runs only once, on the Monday. For example, Thursday goes to Wednesday, then
    ''' Tuesday, then Monday. With dtpTo disabled, the week is not reloaded; only Selected_dt is
    ''' recorded.
    ''' </summary>
    Private Sub dtpFrom_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpFrom.ValueChanged
        If dtpTo.Enabled Then
            If dtpFrom.Value.DayOfWeek = DayOfWeek.Monday Then
                dtpTo.Value = dtpFrom.Value.AddDays(4)
                ShowWeek()
            Else
                SetDtpToFirstDayOfWeek()
            End If
        Else
            If dtpFrom.Value.DayOfWeek = DayOfWeek.Monday Then dtpTo.Value = dtpFrom.Value.AddDays(4)
            Selected_dt = dtpFrom.Value
        End If
    End Sub

    Private Sub dtpTo_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpTo.ValueChanged
        If dtpTo.Value > GetDateTimeFromSQLServer() Then
        End If
    End Sub

    ''' <summary>
    ''' Returns False after a single one-day step back, because the recursion through
    ''' dtpFrom.ValueChanged finishes the job. When dtpFrom is already Monday and the server date is
    ''' also a Monday, it calls the handler directly so the week is shown.
    ''' </summary>
    Private Function SetDtpToFirstDayOfWeek()
        If Not dtpFrom.Value.DayOfWeek = DayOfWeek.Monday Then
            dtpFrom.Value = dtpFrom.Value.AddDays(-1)
            Return False
        ElseIf GetDateTimeFromSQLServer().DayOfWeek = DayOfWeek.Monday Then
            dtpFrom_ValueChanged(Nothing, Nothing)
            Return True
        Else
            Return True
        End If
    End Function

    Private Sub cmdPrev_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrev.Click
        ' Moving by seven days keeps the weekday, so a Monday start stays a Monday and the handler
        ' reloads the week.
        dtpFrom.Value = dtpFrom.Value.AddDays(-7)
    End Sub

    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        dtpFrom.Value = dtpFrom.Value.AddDays(7)
    End Sub

    Private Sub cmdCurrentWeek_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCurrentWeek.Click
        ' Takes the date from the server, not the local clock. The ValueChanged handler then snaps
        ' it to that week's Monday when dtpTo is enabled.
        dtpFrom.Value = GetDateTimeFromSQLServer()
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both for the button being unchecked and for the one being checked.
    ''' Testing Checked keeps ShowWeek to one call per switch.
    ''' </summary>
    Private Sub rbWeek_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbWeekSubject.CheckedChanged, rbWeekSynd.CheckedChanged, rbWeekTeacher.CheckedChanged
        If sender.text <> "" Then
            If sender.checked Then ShowWeek()
        End If
    End Sub

    ''' <summary>
    ''' Used as a hover hook: each time a tooltip is requested, the highlight for the selected
    ''' measure is redrawn from the cell under the mouse.
    ''' </summary>
    Private Sub dgvWeek_CellToolTipTextNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellToolTipTextNeededEventArgs) Handles dgvWeek.CellToolTipTextNeeded
        'Calculate total suspension period by reading the astero notes of the punishments datagrid sent to the TotalSuspensionPeriods function
        If e.ColumnIndex < 0 Then Exit Sub
        Dim stDate As String = dgvWeek.Columns(e.ColumnIndex).Name
        ' For example, "Τρίτη - dd/MM/yyyy" splits into the day name and the date. Only the date
        ' part is passed on as the start date.
        stDate = Split(stDate, " - ")(1) 'get date only

        Dim SuspendedHomeTemp As Boolean = chkSuspended_home.Checked 'By calling SetDgvWeekColors bellow the SuspendedHome checkbox change which in turn call again SetDgvWeekColors or ClearDgvWeekColors
        If dgvPunishments.RowCount > 0 Then
            If Not IsNothing(dgvPunishments.CurrentRow) Then
                Dim PmTitle As String = dgvPunishments.CurrentRow.Cells("Παιδαγωγικό Μέτρο").Value.ToString
                SetDgvWeekColors(TotalSuspensionPeriods(PmTitle, stDate))
            End If
        End If
        ' The handler is detached so that restoring the saved state does not start another round
        ' of colouring.
        RemoveHandler chkSuspended_home.CheckedChanged, AddressOf ChkSuspended_home_CheckedChanged
        chkSuspended_home.Checked = SuspendedHomeTemp
        AddHandler chkSuspended_home.CheckedChanged, AddressOf ChkSuspended_home_CheckedChanged
    End Sub

    ''' <summary>
    ''' Sums periods over the ';'-separated entries of a measure title, and each entry must start
    ''' with a number followed by a space. Day entries add 7 per day, plus 1 for each counted
    ''' weekday whose day name appears in get8ora. Period entries add their number. An entry "με
    ''' αναστολή" also matches the plain test, and the paired block below subtracts the same amount,
    ''' so such entries contribute 0. If an entry's leading number cannot be converted, it adds
    ''' nothing. With the default stDate, the date conversion throws inside the Try, so only the
    ''' 7-per-day part is kept.
    ''' </summary>
    Private Function TotalSuspensionPeriods(ByVal stPoini As String, Optional ByVal stDate As String = "Δευτέρα")
        'Total Suspension periods for a date
        '7 δεκάωρα μεθημερινά
        '40 ώρες εβδομάδα (8 ώρες ανά ημέρα)
        '2 ώρες τη μέρα
        '1 μέρα αποβολή/αποβολή με αναστολή
        'Αποβολή με αναστολή σημαίνει αποβολή κατ επιτοπο ανάλογα με τις περιόδους που αναγράφει

        '1 μέρα αποβολή =7 ώρες
        '4 μέρες αποβολή με αναστολή = 4*5 ώρες κατ επιτόπον αποβολή -12 ώρες ακέραιες = 8 ώρες κατ επιτόπον αποβολή με ακέραιες

        Dim Total_suspension_periods As Integer = 0
        Dim suspension_periods As String() = Split(stPoini, ";")
        For Each suspension_period In suspension_periods

            If suspension_period.Contains("μέρα αποβολή") Or suspension_period.Contains("μέρες αποβολή") Then 'Αποβολή με αναστολή συμπεριλαμαβάνεται σε αυτό το if
                Try 'Αποβολή με αναστολή περιλαμβάνεται σε αυτό το if
                    Dim posSpace As Integer = InStr(suspension_period, " ")
                    ' posSpace includes the space, so Left returns for example "3 ". The implicit
                    ' conversion to Integer gives 3.
                    Dim NoOfDays As Integer = Strings.Left(suspension_period, posSpace)
                    Total_suspension_periods += (NoOfDays * 7)
                    Dim Ora As String() = get8ora()
                    Dim d As Integer = 0
                    Dim i As Integer = 0
                    ' d counts weekdays processed and i counts calendar offset from stDate.
                    ' Weekends advance only i. For example, "2 μέρες αποβολή" starting on a Friday
                    ' visits Friday and Monday and adds 14 plus 1 for each of those days found in
                    ' get8ora.
                    Do While d < NoOfDays
                        Dim ddd As Date = stDate
                        ddd = ddd.AddDays(i)
                        If ddd.DayOfWeek = DayOfWeek.Saturday Or ddd.DayOfWeek = DayOfWeek.Sunday Then 'Αν είναι Σάββατο ή Κυριακή
                            i += 1
                            Continue Do
                        End If
                        Dim MyDayName As String = GetDayNameByDate(ddd.ToString("yyyy/MM/dd"))
                        If Ora.Contains(MyDayName) Then
                            Total_suspension_periods += 1
                        End If
                        d += 1
                        i += 1
                    Loop
                Catch ex As Exception
                End Try
            End If

            ' Mirrors the block above step for step, so the amount it added for the same entry is
            ' taken back. For example, "3 μέρες αποβολή με αναστολή" nets 0.
            If suspension_period.Contains("μέρα αποβολή με αναστολή") Or suspension_period.Contains("μέρες αποβολή με αναστολή") Then
                Try 'Αποβολή με αναστολή περιλαμβάνεται σε αυτό το if
                    Dim posSpace As Integer = InStr(suspension_period, " ")
                    Dim NoOfDays As Integer = Strings.Left(suspension_period, posSpace)
                    Total_suspension_periods -= (NoOfDays * 7)

                    Dim Ora As String() = get8ora()
                    Dim d As Integer = 0
                    Dim i As Integer = 0
                    Do While d < NoOfDays
                        Dim ddd As Date = stDate
                        ddd = ddd.AddDays(i)
                        If ddd.DayOfWeek = DayOfWeek.Saturday Or ddd.DayOfWeek = DayOfWeek.Sunday Then 'Αν είναι Σάββατο ή Κυριακή
                            i += 1
                            Continue Do
                        End If
                        Dim MyDayName As String = GetDayNameByDate(ddd.ToString("yyyy/MM/dd"))
                        If Ora.Contains(MyDayName) Then
                            Total_suspension_periods -= 1
                        End If
                        d += 1
                        i += 1
                    Loop
                Catch ex As Exception
                End Try
            End If

            ' For example, "2 περίοδοι αποβολή" adds 2. The "με αναστολή" variant is cancelled by
            ' the next block in the same way as the day entries.
            If suspension_period.Contains("περίοδος αποβολή") Or suspension_period.Contains("περίοδοι αποβολή") Then
                Try 'Αποβολή με αναστολή περιλαμβάνεται σε αυτό το if
                    Dim posSpace As Integer = InStr(suspension_period, " ")
                    Dim NoOfPeriods As Integer = Strings.Left(suspension_period, posSpace)
                    Total_suspension_periods += NoOfPeriods
                Catch ex As Exception
                End Try
            End If
            If suspension_period.Contains("περίοδος αποβολή με αναστολή") Or suspension_period.Contains("περίοδοι αποβολή με αναστολή") Then
                Try 'Αποβολή με αναστολή περιλαμβάνεται σε αυτό το if
                    Dim posSpace As Integer = InStr(suspension_period, " ")
                    Dim NoOfPeriods As Integer = Strings.Left(suspension_period, posSpace)
                    Total_suspension_periods -= NoOfPeriods
                Catch ex As Exception
                End Try
            End If
        Next
        Return Total_suspension_periods
    End Function

    ''' <summary>
    ''' Paints NoOfPeriods non-empty cells violet, starting at the cell under the mouse. It goes
    ''' down the rest of that day's column and then continues from the top of the following columns.
    ''' For example, hovering the 6th period of a 7-period Monday with 4 periods paints Monday
    ''' periods 6–7 and Tuesday periods 1–2. Violet is not written to the cache, so the next
    ''' RestoreOriginalColor removes it.
    ''' </summary>
    Private Sub SetDgvWeekColors(ByVal NoOfPeriods As Integer)
        Dim mousePos As Point = dgvWeek.PointToClient(Control.MousePosition)
        Dim hti As DataGridView.HitTestInfo = dgvWeek.HitTest(mousePos.X, mousePos.Y)

        ' Nothing happens when the mouse is over a header or outside the cells, or over an empty
        ' (DBNull) cell.
        If Not (hti.ColumnIndex = -1) And Not (hti.RowIndex = -1) Then
            If Not IsDBNull(dgvWeek(hti.ColumnIndex, hti.RowIndex).Value) Then
                ' Clears the previous highlight before the new one is drawn.
                RestoreOriginalColor() 'restores color that changed 
                Dim col As Integer = hti.ColumnIndex
                Dim row As Integer = hti.RowIndex
                For i As Integer = col To dgvWeek.ColumnCount - 1
                    If NoOfPeriods = 0 Then Exit For
                    For j As Integer = row To dgvWeek.RowCount - 1
                        If Not IsDBNull(dgvWeek(i, j).Value) Then
                            dgvWeek(i, j).Style.BackColor = Color.Violet
                            NoOfPeriods -= 1
                            If NoOfPeriods = 0 Then Exit For
                        End If
                    Next
                    ' Every column after the starting one is scanned from its first period.
                    row = 0
                Next

            End If
        End If
    End Sub

    Private Sub dgvWeek_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvWeek.MouseLeave
        'Restores original backcolor of dgvWeek
        Dim SuspendedHomeTemp As Boolean = chkSuspended_home.Checked 'RestoreOriginalColor changes check state of SuspendedHome
        RestoreOriginalColor()
        ' Unlike the tooltip path, this restore keeps the handler attached, so
        ' ChkSuspended_home_CheckedChanged runs if the state differs.
        chkSuspended_home.Checked = SuspendedHomeTemp
    End Sub
    ''' <summary>
    ''' Silently unchecks chkSuspended_home and loads the Absence_Delay rows of the selected
    ''' offence. Cells matching a stored date and period are marked brown, both on screen and in the
    ''' cache. It then sets both check boxes from those rows. The final loop repaints every cell
    ''' from dgvwk_Back_coulours, so only colours held in that cache remain visible.
    ''' </summary>
    Private Sub RestoreOriginalColor()
        Me.Cursor = Cursors.WaitCursor
        RemoveHandler chkSuspended_home.CheckedChanged, AddressOf ChkSuspended_home_CheckedChanged
        chkSuspended_home.Checked = False
        AddHandler chkSuspended_home.CheckedChanged, AddressOf ChkSuspended_home_CheckedChanged

        'Restore original color here
        If Not IsDBNull(dgvPunishments.CurrentRow) Then
            If Not IsNothing(dgvPunishments.CurrentRow) Then
                Dim OffenceID As Integer = dgvPunishments.CurrentRow.Cells("tblOffences_StudentsID").Value
                Dim sqlad As String = "SELECT * FROM [Absence_Delay] WHERE tblOffences_StudentsID=" & OffenceID
                Dim dtad As DataTable = RunSqlAccessR(sqlad, -10, 0)
                If dtad.Rows.Count = 0 Then
                    For i As Integer = 0 To dgvWeek.ColumnCount - 1
                        For j As Integer = 0 To dgvWeek.RowCount - 1
                            If Not IsDBNull(dgvWeek(i, j).Value) Then
                                dgvWeek(i, j).Style.BackColor = Color.White
                            End If
                        Next
                    Next
                Else
                    For i As Integer = 0 To dgvWeek.ColumnCount - 1
                        ' A header "Δευτέρα - dd/MM/yyyy" split on spaces gives the day name, "-"
                        ' and the date, so index 2 is the date. That text is converted to Date
                        ' implicitly.
                        Dim CurrentDatecol As Date = dgvWeek(i, 0).OwningColumn.Name.Split(" ")(2)
                        For j As Integer = 0 To dgvWeek.RowCount - 1
                            ' Grid row j holds lesson period j+1, which matches the Period field.
                            Dim OraN As Integer = j + 1
                            ' Matches on both the column's date and the period number, so one
                            ' stored row marks exactly one cell.
                            Dim query = From sql In dtad Where sql("AbDate") = CurrentDatecol And sql("Period") = OraN Select sql
                            Dim dr As IEnumerable(Of DataRow) = query

                            If dr.Count > 0 Then
                                dgvWeek(i, j).Style.BackColor = Color.Brown
                                dgvwk_Back_coulours(i, j) = Color.Brown
                            Else
                            End If
                        Next
                    Next
                    RemoveHandler chkSuspended_home.CheckedChanged, AddressOf ChkSuspended_home_CheckedChanged
                    ' Only the first stored row decides the Suspended_home state.
                    chkSuspended_home.Checked = dtad.Rows(0)("Suspended_home")
                    AddHandler chkSuspended_home.CheckedChanged, AddressOf ChkSuspended_home_CheckedChanged
                    'Check if non consecutive days of suspension with absence
                    If Not IsConsecutiveDays(OffenceID) Then
                        chkNonConsecutiveDays.Checked = True
                    Else
                        chkNonConsecutiveDays.Checked = False
                    End If
                End If
            End If
        End If

        'Restore original color here
        For Each row As DataGridViewRow In dgvWeek.Rows
            For Each cell As DataGridViewCell In row.Cells
                cell.Style.BackColor = dgvwk_Back_coulours(cell.OwningColumn.Index, row.Index)
            Next
        Next

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Takes the distinct sorted absence dates of an offence and groups them into runs of
    ''' consecutive working days, where Friday followed by Monday counts as consecutive. The first
    ''' run goes to pt1 and the second to pt2; later runs raise pt past 2, and no Case matches them.
    ''' For example, Monday, Tuesday and Thursday give pt1 Monday–Tuesday and pt2 Thursday–Thursday.
    ''' Fewer than two dates leaves the pickers unchanged.
    ''' </summary>
    Private Sub loadnonconsecutivedates(ByVal tblOffences_StudentsID As Integer)
        Dim PMCount As Integer = 0
        Dim stSql As String = "SELECT * FROM [Absence_Delay] WHERE tblOffences_StudentsID=" & tblOffences_StudentsID
        Dim dtad As DataTable = RunSqlAccessR(stSql, -10, 0)

        Dim query2 = From sqlad In dtad Order By sqlad("AbDate") Select sqlad("AbDate")
        Dim orderedads = query2.Distinct
        Dim pt As Integer = 1
        If orderedads.Count < 2 Then Exit Sub

        Dim prevdate As Date = orderedads(0)
        Dim startdate As Date = prevdate
        Dim NonConsecutiveCount As Integer = 0
        Dim tempCounterDates As Integer = 0
        Do While tempCounterDates <= (orderedads.Count - 1)
            prevdate = orderedads(tempCounterDates)
            Dim dttemp As Date = orderedads(tempCounterDates)
            ' prevdate holds the next expected working day. The run grows while the next actual
            ' date equals it.
            Do While prevdate.Date = dttemp.Date
                prevdate = prevdate.AddDays(1)
                'check if saturday or sunday
                Do While prevdate.DayOfWeek = DayOfWeek.Saturday Or prevdate.DayOfWeek = DayOfWeek.Sunday
                    prevdate = prevdate.AddDays(1)
                Loop
                tempCounterDates += 1
                ' Stops at the end of the list so the index does not go past the last date.
                If tempCounterDates = orderedads.Count Then Exit Do
                dttemp = orderedads(tempCounterDates)
            Loop
            ' The last date consumed by the inner loop closes the run.
            Dim endate As Date = orderedads(tempCounterDates - 1)
            ' All six handlers are detached so that filling the pickers does not trigger
            ' pt1DtpFrom_ValueChanged for each assignment.
            RemoveHandler Me.pt1DtpFrom.ValueChanged, AddressOf pt1DtpFrom_ValueChanged
            RemoveHandler Me.pt1DtpTo.ValueChanged, AddressOf pt1DtpFrom_ValueChanged
            RemoveHandler Me.pt1Cb.CheckedChanged, AddressOf pt1DtpFrom_ValueChanged

            RemoveHandler Me.pt2DtpFrom.ValueChanged, AddressOf pt1DtpFrom_ValueChanged
            RemoveHandler Me.pt2DtpTo.ValueChanged, AddressOf pt1DtpFrom_ValueChanged
            RemoveHandler Me.pt2Cb.CheckedChanged, AddressOf pt1DtpFrom_ValueChanged

            'Check if it contains only one workingday, if yes then assign it to pt1 or pt2
            If endate.Date = startdate.Date Then 'single day
                Select Case pt
                    Case 1
                        pt1Cb.Checked = True
                        pt1DtpFrom.Value = startdate
                        pt1DtpTo.Value = startdate
                    Case 2
                        pt2Cb.Checked = True
                        pt2DtpFrom.Value = startdate
                        pt2DtpTo.Value = startdate
                End Select
            Else
                Select Case pt
                    Case 1
                        pt1Cb.Checked = True
                        pt1DtpFrom.Value = startdate
                        pt1DtpTo.Value = endate
                    Case 2
                        pt2Cb.Checked = True
                        pt2DtpFrom.Value = startdate
                        pt2DtpTo.Value = endate
                End Select
            End If
            AddHandler pt1DtpFrom.ValueChanged, AddressOf pt1DtpFrom_ValueChanged
            AddHandler pt1DtpTo.ValueChanged, AddressOf pt1DtpFrom_ValueChanged
            AddHandler pt1Cb.CheckedChanged, AddressOf pt1DtpFrom_ValueChanged

            AddHandler pt2DtpFrom.ValueChanged, AddressOf pt1DtpFrom_ValueChanged
            AddHandler pt2DtpTo.ValueChanged, AddressOf pt1DtpFrom_ValueChanged
            AddHandler pt2Cb.CheckedChanged, AddressOf pt1DtpFrom_ValueChanged

            ' The date that broke the run starts the next one in the next slot.
            If tempCounterDates < orderedads.Count Then
                pt += 1
                startdate = orderedads(tempCounterDates)
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Ignores header clicks and needs a selected measure.
    ''' </summary>
    Private Sub dgvWeek_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvWeek.CellClick
        If e.ColumnIndex < 0 Or e.RowIndex < 0 Then Exit Sub
        If dgvPunishments.RowCount > 0 Then
            If Not IsNothing(dgvPunishments.CurrentRow) Then
                Dim stDate As String = dgvWeek.Columns(e.ColumnIndex).Name
                stDate = Split(stDate, " - ")(1) 'get date only
                Dim PmTitle As String = dgvPunishments.CurrentRow.Cells("Παιδαγωγικό Μέτρο").Value
                Dim PunishingTeacher As String = dgvPunishments.CurrentRow.Cells("Καθηγητής που επέβαλε το Παιδαγωγικό Μέτρο").Value

                ' The assignment is refused when the user did not impose the measure and
                ' UserPrivilages is 4 or more.
                If PunishingTeacher <> TeacherName And UserPrivilages >= 4 Then 'And gradia user cannot add new Pm
                    MsgBox("Δεν έχετε επιβάλει εσείς το παιδαγωγικό μέτρο και ΔΕΝ μπορεί προχωρήσει η ανάθεση." + vbNewLine + "Ανάθεση παιδαγωγικού μέτρου μπορεί να κάνει ΜΟΝΟ ο ΒΔ που επέβαλε το παιδαγωγικό μέτρο οι ΒΔΑ και Διευθυντής", vbInformation, "Αδυναμία ανάθεσης Π.Μ.")
                    Exit Sub
                End If

                ' The count is computed from the clicked day, the same way the hover highlight
                ' computes it, and is passed to SavePun with the clicked cell.
                Dim NoOfPeriods As Integer = TotalSuspensionPeriods(PmTitle, stDate)
                SavePun(NoOfPeriods, e.ColumnIndex, e.RowIndex, True, True)
                Dim NoMySum As Boolean = False
                ' NoMySum becomes True above 7, or at exactly 7 when the clicked day is not in
                ' get8ora. For example, "7 περίοδοι αποβολή" on a day listed in get8ora leaves it
                ' False, while "1 μέρα αποβολή" gives 7 or 8 and so always True.
                If NoOfPeriods >= 7 Then
                    If NoOfPeriods > 7 Then
                        NoMySum = True
                    ElseIf NoOfPeriods = 7 Then
                        Dim Ora As String() = get8ora()
                        Dim dttemp = Date.ParseExact(stDate, "dd/MM/yyyy", System.Globalization.DateTimeFormatInfo.InvariantInfo)
                        Dim MyDayName As String = GetDayNameByDate(dttemp.ToString("yyyy/MM/dd"))
                        If Not Ora.Contains(MyDayName) Then 'Αν συμφωνεί με το επτάωρο
                            NoMySum = True 'Να μην αλλάξει το άθροισμα γιατί είναι σταθερό και είναι 7
                        End If
                    End If
                End If
                ' The handler is still attached here, so a change of state runs
                ' ChkSuspended_home_CheckedChanged before dgvPunishments_SelectionChanged
                ' refreshes the view.
                chkSuspended_home.Checked = NoMySum
                dgvPunishments_SelectionChanged(Nothing, Nothing)
            End If
        End If
    End Sub
End Class
