' Implements the toolbar and menu actions of the substitutes form, including the date up to which
' substitutes are shown to teachers, stored in the Settings table. The print button first runs
' autoUpdatemaxDateToViewSubstitutes, which loads the stored limit into
' dtmaxDateToViewSubstitutes. If the user confirms the prompt, that routine moves the limit
' forward, and the picker's ValueChanged handler writes the new value back to Settings. Selecting
' a cell in dgvAbscent refreshes dgvP_R and the teacher's day programme. btnAbsLastPeriod_Click
' reworks absence rows from the day's substitute entries.
Imports System.Data.SqlClient
Partial Public Class FrmSubstitutes
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The three catalogue menu entries share one print routine and differ only in the mode code
    ''' they pass.
    ''' </summary>
    Private Sub MnuPrint_StudentCatalogue_AllPeriods_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPrint_StudentCatalogue_AllPeriods.Click
        mnuPrintStudentCatalogue(1) 'all periods

    End Sub
    Private Sub MnuPrint_StudentCatalogue_Only7period_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPrint_StudentCatalogue_Only7period.Click
        mnuPrintStudentCatalogue(2) 'only7period
    End Sub
    Private Sub mnuPrint_StudentCatalogue_NoSubstitute_Click(sender As Object, e As EventArgs) Handles mnuPrint_StudentCatalogue_NoSubstitute.Click
        mnuPrintStudentCatalogue(3) 'noSubstitute
    End Sub
    ''' <summary>
    ''' Offers to publish the substitutes up to the selected day, but only to users who qualify: an
    ''' administrator, or a user with an approved extra duty of type 4, 1 or 16 under their own
    ''' name.
    ''' </summary>
    Private Sub autoUpdatemaxDateToViewSubstitutes()
        If IsNothing(tblExtraDuties_) Then CopyTabletblExtraDuties_()
        Dim autoShowSubstitutes As Boolean = False
        ''Κατεβάσ΄ το μενού να είναι ορατό στους πολύ απασχολημένους..
        For Each i As Integer In From dt In tblExtraDuties_ Where dt!dtApproved And dt!dtTeacherName = TeacherName Select dt!dtType Distinct
            ' One matching duty type is enough; the flag is never reset inside the loop.
            If i = 4 Or i = 1 Or i = 16 Then autoShowSubstitutes = True
        Next
        If UserPrivilages() = 0 Then autoShowSubstitutes = True 'set admin as always a very busy tech. admin
        ' Both dates go through a yyyy/MM/dd string to drop the time part, so a picker value of
        ' 14:30 on a day compares as midnight of that day.
        Dim myDateTime As Date = CDate(Me.DateTimePicker1.Value.ToString("yyyy/MM/dd"))
        ' Falls back to the server's current day when Settings has no row or a null limit.
        Dim dLastdateToShowSubs As Date = CDate(GetDateTimeFromSQLServer.ToString("yyyy/MM/dd"))

        Dim sSQL = "SELECT maxDateToViewSubstitutes FROM Settings"
        Dim tblTeachersDay As DataTable = RunSqlAccessR(sSQL)

        If tblTeachersDay.Rows.Count > 0 Then
            If Not IsDBNull(tblTeachersDay.Rows(0)!maxDateToViewSubstitutes) Then dLastdateToShowSubs = CDate(CDate(tblTeachersDay.Rows(0)!maxDateToViewSubstitutes).ToString("yyyy/MM/dd"))
        End If

        ' The handler is detached so that loading the stored limit does not write it straight back
        ' to Settings, and it is reattached before the prompt so that a Yes answer is saved.
        RemoveHandler Me.dtmaxDateToViewSubstitutes.ValueChanged, AddressOf dtmaxDateToViewSubstitutes_ValueChanged
        Me.dtmaxDateToViewSubstitutes.Value = dLastdateToShowSubs
        AddHandler Me.dtmaxDateToViewSubstitutes.ValueChanged, AddressOf dtmaxDateToViewSubstitutes_ValueChanged

        If autoShowSubstitutes Then

            ' The prompt appears only when the stored limit is earlier than the selected day: a
            ' limit of the previous day prompts, while an equal day does not.
            If dLastdateToShowSubs < myDateTime Then
                Dim answer As MsgBoxResult = MsgBox("Έχουν ολοκληρωθεί οι αναπληρώσεις;" & vbCrLf &
                "Θέλετε να εμφανίζονται στους καθηγητές;", MsgBoxStyle.YesNo, "Εμφάνιση αναπληρώσεων")

                ' Assigning the picker fires dtmaxDateToViewSubstitutes_ValueChanged, which stores
                ' the selected day as the new limit.
                If answer = MsgBoxResult.Yes Then
                    'update max view date
                    Me.dtmaxDateToViewSubstitutes.Value = Me.DateTimePicker1.Value
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Resets the paging state that PrintSubstitutes reads, with Print_Choice 2, after the publish
    ''' prompt has been handled.
    ''' </summary>
    Private Sub cmdPrint2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint2.Click
        autoUpdatemaxDateToViewSubstitutes()

        NextPage = False ' start with relax
        CurrRecord = 0
        CurrPage = 1
        Print_Choice = 2
        PrintSubstitutes()

    End Sub
    ''' <summary>
    ''' Stamps the server time in 24-hour H:mm:ss form onto every AbscentTeachers and Substitutes
    ''' row of the selected day; the returned tables are not used.
    ''' </summary>
    Private Sub UpdateLastDateTimeSaved()
        Dim sql As String
        sql = "UPDATE AbscentTeachers SET LastSaved='" & GetDateTimeFromSQLServer.ToString("yyyy/MM/dd H:mm:ss") & "' WHERE AbDate='" & Me.DateTimePicker1.Value.ToString("yyyy/MM/dd") & "'"
        Dim tblTeachersDay As DataTable = RunSqlAccessR(sql)
        sql = "UPDATE Substitutes SET LastSaved='" & GetDateTimeFromSQLServer.ToString("yyyy/MM/dd H:mm:ss") & "' WHERE dte='" & Me.DateTimePicker1.Value.ToString("yyyy/MM/dd") & "'"
        tblTeachersDay = RunSqlAccessR(sql)
    End Sub

    ''' <summary>
    ''' Forwards the current cell's coordinates and does nothing while the grid has no current cell.
    ''' </summary>
    Private Sub dgvAbscent_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvAbscent.SelectionChanged
        If dgvAbscent.CurrentCell Is Nothing Then Exit Sub
        Dim iRowIndex = dgvAbscent.CurrentCell.RowIndex
        Dim iColumnIndex = dgvAbscent.CurrentCell.ColumnIndex
        dgvAbscent_Cell_SelectionChanged_Clicked(iRowIndex, iColumnIndex)
    End Sub
    Private Sub dgvAbscent_Cell_SelectionChanged_Clicked(ByVal iRowIndex As Integer,
                                                        ByVal iColumnIndex As Integer)
        ' A row index of -1 resets the period grid with column 0 instead of showing a teacher.
        If iRowIndex <> -1 Then
            FilldgvP_RandAddColorCodes(iColumnIndex, iRowIndex)

            Me.Cursor = Cursors.WaitCursor
            ' Selects the first cell and calls the selection handler directly, so the dependent
            ' display refreshes even when the selection itself did not change.
            If dgvP_R.RowCount > 0 Then
                dgvP_R.ClearSelection()
                dgvP_R.CurrentCell = dgvP_R.Rows(0).Cells(0)
                dgvP_R.Rows(0).Cells(0).Selected = True
                DgvP_R_SelectionChanged(dgvP_R, Nothing)
            End If

            ' A null cell is read as an empty name.
            Dim TeacherName As String = If(IsDBNull(dgvAbscent(iColumnIndex, iRowIndex).Value), "", dgvAbscent(iColumnIndex, iRowIndex).Value)
            If InStr(TeacherName, "Αντί") > 0 Then
                ' Keeps the text before the marker without the space before it: in "ABC Αντί X",
                ' InStr returns 5, so Left takes 3 characters, "ABC".
                TeacherName = Strings.Left(TeacherName, InStr(TeacherName, "Αντί") - 2)
            End If

            ' The Sub_ExoBD placeholder has no day programme, so it is skipped.
            If TeacherName <> Sub_ExoBD Then
                If iColumnIndex = 0 Then
                    lblStCount.Text = "'"
                    lblTS.Text = ""
                End If
                dgvP_R.ClearSelection()
                ShowTeacherDayProg(TeacherName)
            End If
        Else
            FilldgvP_RandAddColorCodes(0, -1)
        End If
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' For each of the day's substitute entries whose FullName contains the marker followed by
    ''' NoOfPer, this finds the teacher it points to and adjusts that teacher's row in dgvAbscent.
    ''' </summary>
    Private Sub btnAbsLastPeriod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbsLastPeriod.Click

        CopyTableSubstitutes_()
        ''αφαιρώ πάσσες αναθέσεις στον εαυτό του
        Dim ct = From Substitutes In Substitutes_
                     Where Substitutes!dte = DateTimePicker1.Value.ToString("yyyy/MM/dd") _
                        And Substitutes!FullName <> Sub_ExoBD
                     Select Substitutes!FullName,
                         Substitutes!dte,
                         Substitutes!Period,
                         Substitutes!SubToWho

        For Each SubItem In ct.ToList
            If SubItem.FullName.Contains(" Αντί " & NoOfPer) Then
                ' Takes the name before " Αντί", with no trailing space.
                Dim TeacherNAme As String = Strings.Left(SubItem.FullName, InStr(SubItem.FullName, " Αντί") - 1)
                ' The absent row stores two columns per period after the first two, so the column
                ' is 2*Period+1; for Period 3 that is column 7, read from the row of SubToWho on
                ' the same date.
                Dim SubToWho As String = (From AbscentTeachers In AbscentTeachers_
                            Where AbscentTeachers!FullName = SubItem.SubToWho _
                            And AbscentTeachers!AbDate = SubItem.dte
                            Select AbscentTeachers).FirstOrDefault.Item(2 + (2 * SubItem.Period) - 1)

                Dim SuggToWho = (From AbscentTeachers In AbscentTeachers_
                            Where AbscentTeachers!FullName = SubToWho _
                                And AbscentTeachers!AbDate = SubItem.dte
                            Select AbscentTeachers)

                ' Counts any existing absence row for that teacher on that date; only when there
                ' is none is a new one added.
                Dim ThereAreAbsentCopysInOtherPeriods As Boolean = False
                If SuggToWho.Count > 0 Then ThereAreAbsentCopysInOtherPeriods = True

                If Not ThereAreAbsentCopysInOtherPeriods Then AddTeacherClassToAbscents(SubToWho, Me.DateTimePicker1.Value)

                ' Rows are matched on the name in the first column.
                For Each drRow As DataGridViewRow In dgvAbscent.Rows
                    If drRow.Cells(0).Value.ToString = SubToWho Then
                        Dim iRowScroll = drRow.Index
                        If Not ThereAreAbsentCopysInOtherPeriods Then
                            For Each DGVC As DataGridViewCell In drRow.Cells
                                ' For a newly added row, every non-empty cell is deleted except
                                ' the first and the last column.
                                If DGVC.Value <> "" Then
                                    Dim dgvCIndex = DGVC.ColumnIndex
                                    If dgvCIndex <> 0 And dgvCIndex < drRow.Cells.Count - 1 Then
                                        DeleteAbsentTeacher(dgvCIndex, iRowScroll)
                                    End If
                                End If
                            Next
                        End If
                        ' These checks read column NoOfPer of the row above the matched row.
                        If dgvAbscent(NoOfPer, iRowScroll - 1).Value.ToString = "" Then
                            DeleteAbsentTeacher(NoOfPer, iRowScroll)
                        End If
                        If dgvAbscent(NoOfPer, iRowScroll - 1).Value = Sub_ExoBD Then
                            ' Replaces the placeholder with a text built from the teacher name,
                            ' the marker and "(Παρουσίες)".
                            dgvAbscent(NoOfPer, iRowScroll - 1).Value = TeacherNAme & " " & "Αντί" & " " & TeacherNAme & " " & "(Παρουσίες)"
                        End If
                    End If
                Next

            End If
        Next
    End Sub
    Private Sub btnAbsenceReasons_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbsenceReasons.Click
        ' Opens the reasons dialog on the currently selected date and disposes it once it closes.
        Dim mfrmAbsents As New frmSubstitutes_Reason
        mfrmAbsents.dtpSelectAbsentDate.Value = DateTimePicker1.Value
        mfrmAbsents.ShowDialog()
        mfrmAbsents.Dispose()
        mfrmAbsents = Nothing
    End Sub
    Private Sub FrmSubstitutes_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'delete unsaved δηλώσεις αποχής from AbscentTeachers
        frmSubstitutes_Reason.DeleteRemovedAbsents()

    End Sub

    ''' <summary>
    ''' Every change writes the date into all Settings rows, because the UPDATE has no WHERE clause.
    ''' </summary>
    Private Sub dtmaxDateToViewSubstitutes_ValueChanged(sender As Object, e As EventArgs) Handles dtmaxDateToViewSubstitutes.ValueChanged
        Dim sql As String
        sql = "UPDATE Settings SET maxDateToViewSubstitutes='" & Me.dtmaxDateToViewSubstitutes.Value.ToString("yyyy/MM/dd") & "'"
        RunSqlAccessR(sql)
    End Sub
End Class
