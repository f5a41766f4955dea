' Handles loading and class selection for the absence-marking form. On load it reads two Settings
' values, fits the form to small screens, fills the student grid through LoadDatagrid, and then
' either presets the absence checkboxes or only recounts the existing ones. Edits to any text box
' or grid cell set is_Dirty through handlers attached recursively, and closing while is_Dirty is
' set asks for confirmation. Choosing a class or co-teaching group through the link label opens a
' selection dialog. Because the label's TextChanged handler reloads the grid, the link handler
' detaches and reattaches it to decide whether a reload happens. When the selection is changed for
' today's date, it also records or locks a teacher swap in tblAlternateWeeks.
Imports System.ComponentModel
Partial Public Class frmSelectAbsentStudents
    Inherits System.Windows.Forms.Form

    Private Sub FrmSelectAbsentStudents_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Answering No to the Yes/No prompt cancels the close; answering Yes lets the form close
        ' and the unsaved changes are dropped.
        If is_Dirty Then
            If MsgBox("Δεν έχετε αποθηκεύσει τους απόντες." + vbCrLf + "Είστε σίγουρος ότι θέλετε να κλείσετε το παράθυρο χωρίς να αποθηκεύσετε τους απόντες;", vbCritical + vbYesNo, "Αποθήκευση αλλαγών") = vbNo Then
                e.Cancel = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Picks the period time table for the date in DateTimePicker1 from the first row returned by
    ''' the DecideOrario procedure. The eight-period table is used when that date's day name appears
    ''' in the ';'-separated days8 list. That first row must exist, per7 must hold at most seven
    ''' ';'-separated pairs and per8 at most eight, and each pair must contain a '-'.
    ''' </summary>
    Private Sub DecideOrario()
        Dim sSQL As String = "EXEC DecideOrario"

        Dim dtOrario As DataTable = RunSqlAccessR(sSQL, -10, 0)
        ' Rows are periods, with column 0 holding the text before the '-' and column 1 the text
        ' after it; for example an entry 'a-b' fills the row with ('a', 'b').
        Dim tmpTimeTable(6, 1) As String
        Dim tmpCounter As Int32 = 0
        Dim tmpArr() As String
        tmpArr = Split(dtOrario.Rows(0).Item("per7"), ";")
        For Each part As String In tmpArr
            Dim TmpPart As String() = Split(part, "-")
            tmpTimeTable(tmpCounter, 0) = TmpPart(0)
            tmpTimeTable(tmpCounter, 1) = TmpPart(1)
            tmpCounter = tmpCounter + 1
        Next
        Dim tmpTimeTable2(7, 1) As String
        tmpCounter = 0
        tmpArr = Split(dtOrario.Rows(0).Item("per8"), ";")
        For Each part As String In tmpArr
            Dim TmpPart As String() = Split(part, "-")
            tmpTimeTable2(tmpCounter, 0) = TmpPart(0)
            tmpTimeTable2(tmpCounter, 1) = TmpPart(1)
            tmpCounter = tmpCounter + 1
        Next

        Dim tmpDays As String() = Split(dtOrario.Rows(0).Item("days8"), ";")
        If tmpDays.Contains(GetDayNameByDate(DateTimePicker1.Value)) Then
            orario = tmpTimeTable2
        Else
            orario = tmpTimeTable
        End If
        ' NoOfPer comes from the array size, not the number of pairs parsed. A 7x2 array has
        ' Length 14, so NoOfPer is 7; an 8x2 array gives 16 and 8, even if fewer rows were filled.
        NoOfPer = Int(orario.Length / 2)
    End Sub

    Private Sub FrmSelectAbsentStudents_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim sSQL As String
        ' A NULL setting counts as False, so Label19 and llblCovid stay hidden unless the value is
        ' set and true.
        sSQL = "SELECT AllowManageOfCovidTests FROM Settings"
        Dim dtAllowManageOfCovidTests As DataTable = RunSqlAccessR(sSQL, -10, 0)
        Dim AllowManageOfCovidTests As Boolean = False
        If Not IsDBNull(dtAllowManageOfCovidTests.Rows(0).Item("AllowManageOfCovidTests")) Then
            If CBool(dtAllowManageOfCovidTests.Rows(0).Item("AllowManageOfCovidTests")) = True Then
                AllowManageOfCovidTests = True
            End If
        End If
        If AllowManageOfCovidTests Then
            Label19.Visible = True
            llblCovid.Visible = True
        Else
            Label19.Visible = False
            llblCovid.Visible = False
        End If
        sSQL = "SELECT Sub_ExoBD FROM Settings"
        Dim dtSub_ExoBD As DataTable = RunSqlAccessR(sSQL, -10, 0)
        ' Sub_ExoBD keeps its previous value when the setting is NULL.
        If Not IsDBNull(dtSub_ExoBD.Rows(0).Item("Sub_ExoBD")) Then Sub_ExoBD = dtSub_ExoBD.Rows(0).Item("Sub_ExoBD")

        Dim width As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim height As Integer = Screen.PrimaryScreen.Bounds.Height
        ' On small screens the form scrolls and shrinks to three quarters of the screen. For
        ' example, 800x600 fails the width test and gives a 600x450 form.
        If width < 1000 Or height < 600 Then
            Me.AutoScroll = True
            Me.Size = New Size(width * 0.75, height * 0.75)
        End If

        Me.Cursor = Cursors.WaitCursor

        LoadDatagrid()

        ' HasAbsences ORs the Απών value of every row, so a single ticked row is enough. It
        ' decides whether SetChkBoxes presets the boxes or UpdateCounters only counts them.
        Dim HasAbsences As Boolean = False
        For Each row As DataGridViewRow In DataGridView2.Rows
            HasAbsences = HasAbsences Or (row.Cells("Απών").Value)
        Next
        ' Dirty tracking is attached after LoadDatagrid, so the initial fill does not set
        ' is_Dirty. It is already in place before SetChkBoxes or UpdateCounters run, so any cell
        ' they change does set it.
        AddDirtyEvent(Me)
        If HasAbsences = False Then
            SetChkBoxes()
        Else
            UpdateCounters()
        End If

        Me.Cursor = Cursors.Default

        ' Only the Απών column stays editable, and sorting is disabled on every column so the row
        ' order cannot change.
        For Each clm As DataGridViewColumn In DataGridView2.Columns
            If clm.Name <> "Απών" Then
                clm.ReadOnly = True
            End If
            clm.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        Dim AbDate As String = DateTimePicker1.Value.ToString("yyyy/MM/dd")
        Dim Period As Int32 = Val(lblPeriod.Text)
        Dim TmSynd As String = lblSubject.Text
        ' More than one distinct TmSynd already recorded for this teacher, date and period sets
        ' AddTmSynd. This code only ever sets it to True, so an earlier True value persists.
        sSQL = "SELECT DISTINCT(TmSynd) FROM Absence WHERE AbDate='" & AbDate & "' And Period = " & Period & " And Teacher='" & SqlText(TeacherName) & "'"
        Dim dt As DataTable = RunSqlAccessR(sSQL, -10, 0)
        If dt.Rows.Count > 1 Then
            AddTmSynd = True
        End If
        SetSelect(Me)
    End Sub
    Private Sub IncreaseRowHeightForWindows8NnoKeyboard()
    End Sub
    Private Sub AddDirtyEvent(ctrl As Control)
        ' Walks the control tree recursively so that controls inside nested containers are covered
        ' too. Calling it twice would attach SetIsDirty twice, which only repeats the same flag
        ' setting.
        For Each crtl As Control In ctrl.Controls
            If TypeOf crtl Is TextBox Then
                Dim TxtBox As TextBox = crtl
                AddHandler TxtBox.TextChanged, AddressOf SetIsDirty
            End If
            If TypeOf crtl Is DataGridView Then
                Dim TxtBox As DataGridView = crtl
                AddHandler TxtBox.CellValueChanged, AddressOf SetIsDirty
            End If
            If crtl.Controls.Count > 0 Then
                AddDirtyEvent(crtl)
            End If
        Next
    End Sub
    Private Sub SetIsDirty(sender As Object, e As EventArgs)
        is_Dirty = True
        ' The marker is appended only once: a title 'X' becomes 'X(*)', and later calls leave it
        ' unchanged.
        If Microsoft.VisualBasic.Right(Me.Text, 3) <> "(*)" Then
            Me.Text = Me.Text + "(*)"
        End If
    End Sub
    ''' <summary>
    ''' Doubles single quotes so the value can sit inside a quoted SQL literal; for example a'b
    ''' becomes a''b.
    ''' </summary>
    Private Function SqlText(value As String) As String
        Return Replace(value, "'", "''")
    End Function
    Public Sub Lnk_lblTmhmaSyndidaskalia_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnk_lblTmhmaSyndidaskalia.LinkClicked
        ' A non-null sender marks a real click and clears AddTmSynd. A call with a null e while
        ' AddTmSynd is False makes the dialog auto-select.
        If Not IsNothing(sender) Then AddTmSynd = False
        Dim frm As New frmSelectTmhmaSyndidaskalia

        Me.Cursor = Cursors.WaitCursor

        If IsNothing(e) And AddTmSynd = False Then
            frm.chkAutoSelect.Checked = True
        End If
        frm.ShowDialog()

        ' Nothing changes unless the dialog returned both a selection and a subject.
        If frm.lblSelection.Text <> "" And frm.lblSubject.Text <> "" Then
            ' The TextChanged handler reloads the grid and resets the checkboxes, so it is
            ' detached while the label is cleared. Reattaching it before or after the new text is
            ' set decides whether that reload runs: a click or AddTmSynd reloads, while a call
            ' with a null e and AddTmSynd False keeps the current grid.
            RemoveHandler lnk_lblTmhmaSyndidaskalia.TextChanged, AddressOf Lnk_lblTmhmaSyndidaskalia_TextChanged
            Dim OldTeacherInCharge As String = lnk_lblTmhmaSyndidaskalia.Text
            lnk_lblTmhmaSyndidaskalia.Text = vbNullString
            If Not IsNothing(e) Or AddTmSynd Then
                AddHandler lnk_lblTmhmaSyndidaskalia.TextChanged, AddressOf Lnk_lblTmhmaSyndidaskalia_TextChanged
            End If
            lblSubject.Text = frm.lblSubject.Text
            lnk_lblTmhmaSyndidaskalia.Text = frm.lblSelection.Text
            If IsNothing(e) And Not AddTmSynd Then
                AddHandler lnk_lblTmhmaSyndidaskalia.TextChanged, AddressOf Lnk_lblTmhmaSyndidaskalia_TextChanged
            End If

            ' Swap bookkeeping runs only when the form's date equals the server date and the
            ' previous label text was not the fixed 'Επιλέξτε Τμήμα/Συνδιδασκαλία' text. Unlocked
            ' tblAlternateWeeks rows from earlier days are purged first.
            If CDate(lblDate.Text).ToString("yyyy/MM/dd") = GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") And OldTeacherInCharge <> "Επιλέξτε Τμήμα/Συνδιδασκαλία" Then
                Dim sSQL As String
                sSQL = "DELETE FROM tblAlternateWeeks WHERE AWDate<'" + GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") + "' AND AWLocked=0"
                RunSqlAccessR(sSQL, -10, 0)
                sSQL = "SELECT [TimeTableID] FROM [TimeTable] WHERE TeacherName='" + SqlText(TeacherName) + "' AND TmSynd='" + SqlText(frm.lblSelection.Text) + "'"
                Dim dtTeacher As DataTable = RunSqlAccessR(sSQL, -10, 0)
                ' Continues only if the current teacher has a TimeTable entry for the chosen
                ' TmSynd. It then takes the first teacher scheduled for that TmSynd at this period
                ' on today's day name.
                If dtTeacher.Rows.Count > 0 Then
                    sSQL = "SELECT TeacherName FROM [TimeTable] WHERE TmSynd='" & SqlText(frm.lblSelection.Text) & "' AND Period=" & lblPeriod.Text & " AND Day='" & GetDayNameByDate(GetDateTimeFromSQLServer()) & "'"
                    dtTeacher = RunSqlAccessR(sSQL, -10, 0)
                    If dtTeacher.Rows.Count > 0 Then
                        Dim OldTeacher As String = dtTeacher.Rows(0).Item("TeacherName")
                        If OldTeacher <> TeacherName Then
                            ' Looks for an unlocked row for today in which the other teacher and
                            ' the chosen TmSynd come first and this teacher with the previous
                            ' selection comes second. That is the mirror of the pair this method
                            ' records below.
                            sSQL = "SELECT [AWId] FROM [tblAlternateWeeks] WHERE FirstTeacher='" & SqlText(OldTeacher) & "' AND FirstTmSynd='" & SqlText(frm.lblSelection.Text) & "' AND SecondTeacher='" & SqlText(TeacherName) & "' AND SecondTmSynd='" & SqlText(OldTeacherInCharge) & "' AND AWPeriod=" & lblPeriod.Text & " AND DayName='" & GetDayNameByDate(GetDateTimeFromSQLServer()) & "' AND AWDate='" & GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") & "' AND AWLocked=0"
                            dtTeacher = RunSqlAccessR(sSQL, -10, 0)
                            If dtTeacher.Rows.Count > 0 Then
                                Dim Oldid As Int32 = dtTeacher.Rows(0).Item("AWId")
                                sSQL = "SELECT [AWId] FROM [tblAlternateWeeks] WHERE (FirstTeacher='" + SqlText(TeacherName) + "' OR FirstTeacher='" + SqlText(OldTeacher) + "') AND (FirstTmSynd='" + SqlText(OldTeacherInCharge) + "' OR FirstTmSynd='" + SqlText(frm.lblSelection.Text) + "') AND (SecondTeacher='" + SqlText(TeacherName) + "' OR SecondTeacher='" + SqlText(OldTeacher) + "') AND (SecondTmSynd='" + SqlText(OldTeacherInCharge) + "' OR SecondTmSynd='" + SqlText(frm.lblSelection.Text) + "') AND AWDate<='" + GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") + "' AND AWLocked=1"
                                dtTeacher = RunSqlAccessR(sSQL, -10, 0)
                                ' If locked rows up to today exist for any combination of the two
                                ' teachers and the two TmSynd values, they and the matched row are
                                ' deleted. One unlocked row is then inserted with this teacher
                                ' first, AWPeriod 99 and AWWeekOddEven 0; otherwise the matched
                                ' row is locked.
                                If dtTeacher.Rows.Count > 0 Then
                                    For Each row As DataRow In dtTeacher.Rows
                                        sSQL = "DELETE FROM tblAlternateWeeks WHERE AWId=" & row.Item("AWId")
                                        RunSqlAccessR(sSQL, -10, 0)
                                    Next
                                    sSQL = "DELETE FROM tblAlternateWeeks WHERE AWId=" & Oldid
                                    RunSqlAccessR(sSQL, -10, 0)
                                    sSQL = "INSERT INTO tblAlternateWeeks (FirstTeacher, FirstTmSynd, SecondTeacher, SecondTmSynd, DayName, AWPeriod, AWWeekOddEven, AWLocked, AWDate) VALUES ('" & SqlText(TeacherName) & "','" & SqlText(OldTeacherInCharge) & "','" & SqlText(OldTeacher) & "', '" & SqlText(frm.lblSelection.Text) & "', '" & GetDayNameByDate(GetDateTimeFromSQLServer()) & "', " & 99 & ", " & 0 & ", " & 0 & ", '" & GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") & "')"
                                    RunSqlAccessR(sSQL, -10, 0)
                                Else
                                    sSQL = "UPDATE tblAlternateWeeks SET AWLocked = " & 1 & " WHERE AWId=" & Oldid & ";"
                                    RunSqlAccessR(sSQL, -10, 0)
                                End If
                            Else
                                ' Week parity uses the client's date, with weeks starting on
                                ' Sunday and week 1 containing 1 January. For example, week 23
                                ' gives 1 and week 24 gives 0.
                                Dim WNo As Integer = DatePart(DateInterval.WeekOfYear, Date.Today, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                                Dim WeekOddEven As Int32 = WNo Mod 2
                                sSQL = "SELECT [AWId] FROM [tblAlternateWeeks] WHERE (FirstTeacher='" & SqlText(TeacherName) & "' OR FirstTeacher='" & SqlText(OldTeacher) & "') AND (FirstTmSynd='" & SqlText(OldTeacherInCharge) & "' OR FirstTmSynd='" & SqlText(frm.lblSelection.Text) & "') AND (SecondTeacher='" & SqlText(TeacherName) & "' OR SecondTeacher='" & SqlText(OldTeacher) & "') AND (SecondTmSynd='" & SqlText(OldTeacherInCharge) & "' OR SecondTmSynd='" & SqlText(frm.lblSelection.Text) & "') AND DayName='" & GetDayNameByDate(GetDateTimeFromSQLServer()) & "' AND AWDate='" & GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") & "'"
                                dtTeacher = RunSqlAccessR(sSQL, -10, 0)
                                ' A new unlocked row for this period and parity is inserted only
                                ' if no row for today and this day name already links any
                                ' combination of the two teachers and the two TmSynd values.
                                If dtTeacher.Rows.Count = 0 Then
                                    sSQL = "INSERT INTO tblAlternateWeeks (FirstTeacher, FirstTmSynd, SecondTeacher, SecondTmSynd, DayName, AWPeriod, AWWeekOddEven, AWLocked, AWDate) VALUES ('" & SqlText(TeacherName) & "','" & SqlText(OldTeacherInCharge) & "','" & SqlText(OldTeacher) & "', '" & SqlText(frm.lblSelection.Text) & "', '" & GetDayNameByDate(GetDateTimeFromSQLServer()) & "', " & lblPeriod.Text & ", " & WeekOddEven & ", " & 0 & ", '" & GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") & "')"
                                    RunSqlAccessR(sSQL, -10, 0)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Me.Cursor = Cursors.Default
        frm = Nothing
    End Sub
    ''' <summary>
    ''' Runs on every change of the label text while it is attached, including the sets made in the
    ''' link handler. It reloads the grid and resets the absence checkboxes, which replaces any
    ''' ticks not yet saved.
    ''' </summary>
    Public Sub Lnk_lblTmhmaSyndidaskalia_TextChanged(sender As Object, e As EventArgs) Handles lnk_lblTmhmaSyndidaskalia.TextChanged
        Me.Cursor = Cursors.WaitCursor
        LoadDatagrid()
        SetChkBoxes()
        Me.Cursor = Cursors.Default

    End Sub
End Class
