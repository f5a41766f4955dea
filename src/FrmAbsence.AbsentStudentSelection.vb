' Handles a click in the AM column of any of the eight period grids. It records each row's marks,
' fills the frmSelectAbsentStudents dialog with the teacher's class (TmSynd) and subject for the
' picked date and period, and shows the dialog modally. The class and subject come from the cached
' TimeTable_, or from the Substitutes table when the first lesson has no TmSynd. After the dialog
' closes, LoadAll reloads the grids and the recorded marks are written back by AM into the grid,
' the Absence table and the cached Absence_. Absences the same student has in later periods may
' also be deleted.
Imports System.Data.OleDb

Partial Public Class FrmAbsence
    Inherits System.Windows.Forms.Form

    Private Sub DataGridView1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellClick, DataGridView2.CellClick, DataGridView3.CellClick, DataGridView4.CellClick, DataGridView5.CellClick, DataGridView6.CellClick, DataGridView7.CellClick, DataGridView8.CellClick
        Cursor = Cursors.WaitCursor
        SetControlsPositionAndSize(sender, Nothing)
        ' Only the AM column opens the dialog. The row index is not checked, so any cell in that
        ' column triggers it.
        If e.ColumnIndex = sender.Columns("AM").Index Then
            ' These dictionaries record the marks as they stand before the dialog, keyed by AM, so
            ' they can be put back after LoadAll rebuilds the grid.
            Dim dSelectedAbsents As New Dictionary(Of Long, Integer)
            Dim dSelectedUniform As New Dictionary(Of Long, Boolean)
            Dim cSelectedDisturb As New Dictionary(Of Long, Boolean)
            Dim dAdixnhCollection As New Dictionary(Of Long, Boolean)
            Dim dSelectedActivity As New Dictionary(Of Long, Boolean)

            For Each ROW As DataGridViewRow In sender.Rows
                ' Rows whose AM equals AM_Kanenas go into no dictionary, so the restore loop
                ' treats them as unmarked.
                If ROW.Cells("AM").Value <> AM_Kanenas Then
                    ' Val returns 0 for text that is not a number, so only positive delays are
                    ' recorded. For example, "5" gives 5, while "abc" gives 0 and is skipped.
                    If ROW.Cells("Καθυστέρηση").Value.ToString.Length > 0 AndAlso Val(ROW.Cells("Καθυστέρηση").Value) > 0 Then
                        ' When two rows share an AM, the first row's value is kept.
                        If Not dSelectedAbsents.ContainsKey(ROW.Cells("AM").Value) Then dSelectedAbsents.Add(ROW.Cells("AM").Value, Val(ROW.Cells("Καθυστέρηση").Value))
                    End If
                    ' Excuse permit and activity are recorded for every row, whether true or
                    ' false. Uniform and disturb below are recorded only when set.
                    If Not dAdixnhCollection.ContainsKey(ROW.Cells("AM").Value) Then dAdixnhCollection.Add(ROW.Cells("AM").Value, ROW.Cells("Άδ. Εξ.").Value)
                    If ROW.Cells("Στολή").Value Then
                        If Not dSelectedUniform.ContainsKey(ROW.Cells("AM").Value) Then dSelectedUniform.Add(ROW.Cells("AM").Value, ROW.Cells("Στολή").Value)
                    End If
                    If ROW.Cells("Ενόχληση").Value Then
                        If Not cSelectedDisturb.ContainsKey(ROW.Cells("AM").Value) Then cSelectedDisturb.Add(ROW.Cells("AM").Value, ROW.Cells("Ενόχληση").Value)
                    End If
                    If Not dSelectedActivity.ContainsKey(ROW.Cells("AM").Value) Then dSelectedActivity.Add(ROW.Cells("AM").Value, ROW.Cells("Δραστ.").Value)
                End If
            Next

            Dim dialog As frmSelectAbsentStudents
            dialog = frmSelectAbsentStudents

            ' The period is the grid name's last digit. For example, DataGridView3 gives 3.
            Dim period As Integer = CInt(Strings.Right(sender.Name, 1))
            ' Converting to yyyy/MM/dd text and back drops the time of day, so _Date is midnight
            ' of the picked day.
            Dim _Date As Date = CDate(DateTimePicker1.Value.ToString("yyyy/MM/dd"))
            Dim dDayName As String = GetDayNameByDate(DateTimePicker1.Value)
            Dim sqlTeacher As String = Replace(TeacherName, "'", "''")

            Dim _TimeTable As EnumerableRowCollection(Of DataRow) = TimeTable_.AsEnumerable.Where(Function(TimeTable) TimeTable("TeacherName") = TeacherName And TimeTable("Day") = dDayName And TimeTable("Period") = period)
            Dim _TimeTableColl = (From TimeTable In _TimeTable Select New With {.TmSynd = TimeTable.Item("TmSynd"), .Subject = TimeTable.Item("Subject")}).ToList

            Dim dt As New DataTable
            dt.Columns.Add("TmSynd", Type.GetType("System.String"))
            dt.Columns.Add("Subject", Type.GetType("System.String"))

            For Each lesson In _TimeTableColl
                Dim dr As DataRow = dt.NewRow()
                ' The stored TmSynd is passed through GetRightTmSynd with the teacher and the
                ' picked date before it is used.
                dr("TmSynd") = GetRightTmSynd(TeacherName, DateTimePicker1.Value, lesson.TmSynd)
                dr("Subject") = lesson.Subject
                dt.Rows.Add(dr)
            Next

            If dt.Rows.Count > 0 Then
                ' Only the first lesson is checked. An empty TmSynd sends the lookup to
                ' Substitutes for this teacher, date, day and period.
                If dt.Rows(0).Item("TmSynd").ToString = "" Then
                    Dim SubToList As DataTable
                    ' LEFT cuts FullName just after the space that starts " Αντί", leaving the
                    ' name with one trailing space. SQL Server ignores trailing spaces in =
                    ' comparisons, so the teacher matches either as the plain FullName or as the
                    ' part before " Αντί".
                    Dim dStr As String = "SELECT Substitutes.Period, TmSynd, SubToWho, FullName, Subject FROM " &
                        "[Substitutes] JOIN TimeTable on (TmSynd=SubToWho OR TeacherName=SubToWho) AND TimeTable.Period=Substitutes.Period " &
                        "WHERE (left(FullName,CHARINDEX(' Αντί',FullName))='" & sqlTeacher & "' OR FullName='" & sqlTeacher & "') AND dte='" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "' AND Day='" &
                        GetDayNameByDate(DateTimePicker1.Value) & "' AND Substitutes.Period=" & period & ""
                    SubToList = RunSqlAccessR(dStr)
                    If (SubToList.Rows.Count > 0) Then
                        If SubToList.Rows(0).Item("FullName").ToString.Contains("Αντί") Then
                            ' A FullName ending in a digit takes that digit as a period in this
                            ' teacher's own timetable for the day. For example, a trailing 5 gives
                            ' the class and subject the teacher has in period 5.
                            If IsNumeric(Strings.Right(SubToList.Rows(0).Item("FullName"), 1)) Then
                                dStr = "SELECT [Subject], [TmSynd] FROM [TimeTable] WHERE TeacherName='" & sqlTeacher & "' AND day='" & dDayName & "' AND Period=" & Strings.Right(SubToList.Rows(0).Item("FullName"), 1)
                                SubToList = RunSqlAccessR(dStr)
                                If SubToList.Rows.Count > 0 Then
                                    dt.Rows(0).Item("TmSynd") = SubToList.Rows(0).Item("TmSynd")
                                    dt.Rows(0).Item("Subject") = SubToList.Rows(0).Item("Subject")
                                End If
                            Else
                                ' Otherwise the whole FullName is matched against TeacherName in
                                ' the cached timetable for the same day and period.
                                Dim _TimeTable_ As EnumerableRowCollection(Of DataRow) = TimeTable_.AsEnumerable.Where(Function(TimeTable) TimeTable("TeacherName") = SubToList.Rows(0).Item("FullName").ToString And TimeTable("Day") = dDayName And TimeTable("Period") = period)
                                Dim _TimeTableColl_ = (From TimeTable In _TimeTable_ Select TimeTable.Item("Subject")).Distinct.ToList

                                If _TimeTableColl_.Count > 0 Then
                                    dt.Rows(0).Item("TmSynd") = SubToList.Rows(0).Item("TmSynd")
                                    dt.Rows(0).Item("Subject") = _TimeTableColl_(0)
                                    ' With more than one distinct subject the first is shown.
                                    ' AutoSelect then makes the dialog's link-click handler run
                                    ' before the dialog is shown.
                                    If _TimeTableColl_.Count > 1 Then AutoSelect = True
                                Else
                                    dt.Rows(0).Item("TmSynd") = SubToList.Rows(0).Item("TmSynd")
                                    ' With no timetable match, the subject is built from the
                                    ' substitute row and SubToWho, prefixed with "Αλλαγή - ".
                                    dt.Rows(0).Item("Subject") = "Αλλαγή - " & SubToList.Rows(0).Item("Subject") & "(" & SubToList.Rows(0).Item("SubToWho") & ")"
                                End If
                            End If
                        Else
                            dt.Rows(0).Item("TmSynd") = SubToList.Rows(0).Item("TmSynd")
                            ' A substitute row without " Αντί" in FullName is shown as
                            ' "Αναπλήρωση" with SubToWho in brackets.
                            dt.Rows(0).Item("Subject") = "Αναπλήρωση(" & SubToList.Rows(0).Item("SubToWho") & ")"
                        End If
                    End If
                End If
                If dt.Rows(0).Item("TmSynd").ToString <> "" Then
                    ' The TextChanged handler is detached so that setting the label text below
                    ' does not run it. It is attached again after both branches.
                    RemoveHandler dialog.lnk_lblTmhmaSyndidaskalia.TextChanged, AddressOf dialog.Lnk_lblTmhmaSyndidaskalia_TextChanged
                    Dim strDate As String = DateTimePicker1.Value.ToString("yyyy/MM/dd")
                    Dim periodAbsences As New DataTable
                    Dim absenceFilter As String = "Teacher = '" & sqlTeacher & "' And AbDate = '" & strDate & "' And Period = " & period & ""
                    Dim absenceRows() As DataRow = Absence_.Select(absenceFilter)
                    ' CopyToDataTable throws on an empty array, so it runs only when rows were
                    ' found. Otherwise periodAbsences stays an empty table.
                    If absenceRows.Count > 0 Then periodAbsences = absenceRows.CopyToDataTable
                    If periodAbsences.Rows.Count > 0 Then
                        Dim TmSynd As String = ""
                        Dim Subject As String = ""
                        ' When absences already exist for this period, the grid's current row
                        ' supplies TmSynd and Subject. The first cached absence is used only when
                        ' there is no current row.
                        If Not IsNothing(sender.Currentrow) Then
                            TmSynd = sender.CurrentRow.Cells("TmSynd").Value
                            Subject = sender.CurrentRow.Cells("Subject").Value
                        Else
                            TmSynd = periodAbsences.Rows(0).Item("TmSynd")
                            Subject = periodAbsences.Rows(0).Item("Subject")
                        End If
                        dialog.lnk_lblTmhmaSyndidaskalia.Text = TmSynd
                        dialog.lblSubject.Text = Subject
                    Else
                        dialog.lnk_lblTmhmaSyndidaskalia.Text = dt.Rows(0).Item("TmSynd").ToString
                        dialog.lblSubject.Text = dt.Rows(0).Item("Subject").ToString
                    End If
                    AddHandler dialog.lnk_lblTmhmaSyndidaskalia.TextChanged, AddressOf dialog.Lnk_lblTmhmaSyndidaskalia_TextChanged
                Else
                    ' Reached when the substitute lookup still left TmSynd empty.
                    TeacherHasNoLesson(dialog, period, sender)
                End If
            Else
                ' Reached when the cached timetable has no lesson for this teacher, day and
                ' period.
                TeacherHasNoLesson(dialog, period, sender)
            End If

            dialog.lblPeriod.Text = period
            dialog.lblDate.Text = _Date.ToShortDateString
            dialog.DateTimePicker1.Value = _Date

            ' AutoSelect is cleared after use so that a later click does not repeat the automatic
            ' link click.
            If AutoSelect Then
                dialog.Lnk_lblTmhmaSyndidaskalia_LinkClicked(Nothing, Nothing)
                AutoSelect = False
            End If

            dialog.ShowDialog()

            ' Reloads the grids after the dialog, which may have added or removed absences. The
            ' loop below then restores the marks recorded before the dialog.
            LoadAll()

            Dim LaterAbsencesDeleted As Boolean = False
            For Each gridRow As DataGridViewRow In sender.Rows
                If gridRow.Index <> -1 Then
                    ' Students without a recorded delay, including ones added in the dialog, get
                    ' an empty delay cell. Their Delay column in the database is not updated.
                    gridRow.Cells("Καθυστέρηση").Value = If(dSelectedAbsents.ContainsKey(gridRow.Cells("AM").Value), dSelectedAbsents(gridRow.Cells("AM").Value), "")
                    If dSelectedAbsents.ContainsKey(gridRow.Cells("AM").Value) Then
                        ' The delay is saved to the database and to the cached Absence_ row,
                        ' matched by date, period, student and teacher.
                        Dim strSql As String = "UPDATE Absence SET Delay = " & dSelectedAbsents(CLng(gridRow.Cells("AM").Value)) & " WHERE AbDate='" & _Date.ToString("yyyy/MM/dd") & "' AND Period=" & period & " AND StudentID=" & gridRow.Cells("StudentID").Value & " AND Teacher='" & sqlTeacher & "';"
                        RunSqlAccessR(strSql)

                        Dim rows() As DataRow = Absence_.Select("AbDate='" & _Date.ToString("yyyy/MM/dd") & "' " & "AND Period=" & period & " AND StudentID=" & gridRow.Cells("StudentID").Value & " AND Teacher='" & sqlTeacher & "'")

                        If rows.Count > 0 Then rows(0).Item("Delay") = dSelectedAbsents(CLng(gridRow.Cells("AM").Value))

                        ' Only students with a delay are checked for absences by this teacher in
                        ' later periods of the same day. The lesson table in dt is no longer
                        ' needed, so dt is reused for the result.
                        strSql = "SELECT [AbsenceID], [StudentID], [AbDate], [Period], [Teacher] FROM [Absence] WHERE AbDate='" & _Date.ToString("yyyy/MM/dd") & "' AND Period>" & CStr(period) & " AND Teacher='" & sqlTeacher & "' AND StudentID=" & gridRow.Cells("StudentID").Value & ""

                        dt = RunSqlAccessR(strSql)
                        If dt.Rows.Count > 0 Then

                            Dim message As String
                            If dt.Rows.Count = 1 Then
                                message = "Έχετε βάλει απουσία στο μαθητή/τρια: " & gridRow.Cells("AM").Value & " " & gridRow.Cells("Επίθετο").Value & " " & gridRow.Cells("Όνομα").Value & " " & gridRow.Cells("Τμήμα").Value & " " & " σε επόμενη περίοδο."
                                message += vbCrLf & "Θέλετε να διαγράψετε την απουσία της επόμενης περιόδου;"
                            Else
                                message = "Έχετε βάλει απουσίες στο μαθητή/τρια: " & gridRow.Cells("AM").Value & " " & gridRow.Cells("Επίθετο").Value & " " & gridRow.Cells("Όνομα").Value & " " & gridRow.Cells("Τμήμα").Value & " " & " σε επόμενες περιόδους."
                                message += vbCrLf & "Θέλετε να διαγράψετε τις απουσίες των επόμενων περιόδων;"
                            End If

                            ' Yes deletes every later absence found, from the database and from
                            ' the cache. No keeps them all.
                            If MsgBox(message, vbYesNo + vbInformation, "Διαγραφή") = vbYes Then
                                For Each itm As DataRow In dt.Rows
                                    strSql = "DELETE FROM Absence WHERE (((AbsenceID)=" & itm("AbsenceID") & "));" ' Διαγραφή απουσίας
                                    RunSqlAccessR(strSql)

                                    ' Cached rows are matched by date, period, student and teacher
                                    ' rather than by AbsenceID.
                                    Dim laterAbsenceFilter As String = "AbDate='" & itm("AbDate") & "' AND Period=" & itm("Period") & " AND StudentID=" & itm("StudentID") & " AND Teacher='" & Replace(itm("Teacher").ToString, "'", "''") & "'"
                                    Dim laterAbsenceRows() As DataRow = Absence_.Select(laterAbsenceFilter)
                                    For Each itt As DataRow In laterAbsenceRows
                                        Absence_.Rows.Remove(itt)
                                    Next
                                Next
                                ' The grids are reloaded after the loop, which still reads this grid's rows.
                                LaterAbsencesDeleted = True
                            End If
                        End If
                    End If

                    If gridRow.Index <> -1 Then
                        ' The excuse permit was recorded for every row with a valid AM, so every
                        ' such row gets it back and saved.
                        If dAdixnhCollection.ContainsKey(gridRow.Cells("AM").Value) Then
                            gridRow.Cells("Άδ. Εξ.").Value = dAdixnhCollection(gridRow.Cells("AM").Value)
                            Dim excuseSql As Object = "UPDATE Absence SET ExcusePermit = " & If(dAdixnhCollection(CLng(gridRow.Cells("AM").Value)), 1, 0) & " WHERE AbDate='" & _Date.ToString("yyyy/MM/dd") & "' AND Period=" & period & " AND StudentID=" & gridRow.Cells("StudentID").Value & " AND Teacher='" & sqlTeacher & "';"
                            RunSqlAccessR(excuseSql)

                            Dim excuseFilter As String = "AbDate='" & _Date.ToString("yyyy/MM/dd") & "' AND Period=" & period & " AND StudentID=" & gridRow.Cells("StudentID").Value & " AND Teacher='" & sqlTeacher & "'"
                            Dim excuseRows() As DataRow = Absence_.Select(excuseFilter)
                            If excuseRows.Count > 0 Then excuseRows(0).Item("ExcusePermit") = dAdixnhCollection(CLng(gridRow.Cells("AM").Value))
                        End If
                    End If
                    If gridRow.Index <> -1 Then
                        ' Uniform was recorded only when true, so students missing from the
                        ' dictionary get False in the cell. Only true values are saved to the
                        ' database.
                        gridRow.Cells("Στολή").Value = If(dSelectedUniform.ContainsKey(gridRow.Cells("AM").Value), dSelectedUniform(gridRow.Cells("AM").Value), False)
                        If dSelectedUniform.ContainsKey(gridRow.Cells("AM").Value) Then
                            Dim uniformSql As Object = "UPDATE Absence SET Uniform = " & If(dSelectedUniform(CLng(gridRow.Cells("AM").Value)), 1, 0) & " WHERE AbDate='" & _Date.ToString("yyyy/MM/dd") & "' AND Period=" & period & " AND StudentID=" & gridRow.Cells("StudentID").Value & " AND Teacher='" & sqlTeacher & "';"
                            RunSqlAccessR(uniformSql)
                            Dim uniformFilter As String = "AbDate='" & _Date.ToString("yyyy/MM/dd") & "' AND Period=" & period & " AND StudentID=" & gridRow.Cells("StudentID").Value & " AND Teacher='" & sqlTeacher & "'"
                            Dim uniformRows() As DataRow = Absence_.Select(uniformFilter)
                            If uniformRows.Count > 0 Then uniformRows(0).Item("Uniform") = dSelectedUniform(CLng(gridRow.Cells("AM").Value))
                        End If
                    End If
                    If gridRow.Index <> -1 Then
                        ' Disturb follows the same rule as uniform: missing means False in the
                        ' grid, and only true values are written.
                        gridRow.Cells("Ενόχληση").Value = If(cSelectedDisturb.ContainsKey(gridRow.Cells("AM").Value), cSelectedDisturb(gridRow.Cells("AM").Value), False)
                        If cSelectedDisturb.ContainsKey(gridRow.Cells("AM").Value) Then
                            Dim disturbSql As Object = "UPDATE Absence SET Disturb = " & If(cSelectedDisturb(CLng(gridRow.Cells("AM").Value)), 1, 0) & " WHERE AbDate='" & _Date.ToString("yyyy/MM/dd") & "' AND Period=" & period & " AND StudentID=" & gridRow.Cells("StudentID").Value & " AND Teacher='" & sqlTeacher & "';"
                            RunSqlAccessR(disturbSql)

                            Dim disturbFilter As String = "AbDate='" & _Date.ToString("yyyy/MM/dd") & "' AND Period=" & period & " AND StudentID=" & gridRow.Cells("StudentID").Value & " AND Teacher='" & sqlTeacher & "'"
                            Dim disturbRows() As DataRow = Absence_.Select(disturbFilter)
                            If disturbRows.Count > 0 Then disturbRows(0).Item("Disturb") = cSelectedDisturb(CLng(gridRow.Cells("AM").Value))
                        End If
                    End If

                    If gridRow.Index <> -1 Then
                        ' Activity keeps the cell's current value when the AM was not recorded.
                        ' Recorded values, true or false, are saved.
                        gridRow.Cells("Δραστ.").Value = If(dSelectedActivity.ContainsKey(gridRow.Cells("AM").Value), dSelectedActivity(gridRow.Cells("AM").Value), gridRow.Cells("Δραστ.").Value)
                        If dSelectedActivity.ContainsKey(gridRow.Cells("AM").Value) Then
                            Dim goneToActivitySql As Object = "UPDATE Absence SET GoneToActivity = " & If(dSelectedActivity(CLng(gridRow.Cells("AM").Value)), 1, 0) & " WHERE AbDate='" & _Date.ToString("yyyy/MM/dd") & "' AND Period=" & period & " AND StudentID=" & gridRow.Cells("StudentID").Value & " AND Teacher='" & sqlTeacher & "';"
                            RunSqlAccessR(goneToActivitySql)

                            Dim goneToActivityFilter As String = "AbDate='" & _Date.ToString("yyyy/MM/dd") & "' AND Period=" & period & " AND StudentID=" & gridRow.Cells("StudentID").Value & " AND Teacher='" & sqlTeacher & "'"
                            Dim goneToActivityRows() As DataRow = Absence_.Select(goneToActivityFilter)
                            If goneToActivityRows.Count > 0 Then goneToActivityRows(0).Item("GoneToActivity") = dSelectedActivity(CLng(gridRow.Cells("AM").Value))
                        End If
                    End If
                End If
            Next
            ' Later-period absences in other grids were removed, so every grid is loaded again.
            If LaterAbsencesDeleted Then LoadAll()
            ' The dialog is disposed after each use. Its labels and date are set afresh on every
            ' click.
            dialog.Dispose()
        End If
        Cursor = Cursors.Default
    End Sub

End Class
