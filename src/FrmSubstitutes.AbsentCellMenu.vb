' Builds the right-click menu of the absent-teachers grid dgvAbscent, whose rows come in groups of
' three: a name row (index divisible by 3), then a department row, then a room row, with the
' column index serving as the period. The single MouseDown handler clears mnuCell, hit-tests the
' click and runs three independent checks, and at most one of them can match a given cell. A name
' row holding an ordinary name yields a ready-made message text, and a non-empty room row yields
' lists of candidate rooms. A name row equal to Sub_ExoBD yields lists of candidate teachers. Data
' comes from the in-memory TimeTable_ and tblExtraRooms_ tables and from a SQL query on
' AbscentTeachers for the date in DateTimePicker1, and the room and teacher blocks leave the
' clicked cell and teacher in the form fields mnuColumnIndex, mnuRowIndex and AbTeacher.
Imports System.Data
Imports System.Data.OleDb
Imports System.Drawing.Printing

Partial Public Class FrmSubstitutes
    Inherits System.Windows.Forms.Form

    Private Sub DgvAbscent_MouseDown(sender As Object, e As MouseEventArgs) Handles dgvAbscent.MouseDown
        ' Only right clicks do anything here; the wait cursor covers the timetable and database
        ' lookups below and is put back at the very end.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Me.Cursor = Cursors.WaitCursor
            ' Emptied on every right click, so items from a previously clicked cell never carry
            ' over; if none of the three blocks matches, the menu stays empty.
            mnuCell.Items.Clear()
            ' HitTest reports -1 for the row or column when the point is not over one, e.g. on a
            ' header corner, so each block starts by rejecting -1 on either index.
            Dim mtg As DataGridView.HitTestInfo = dgvAbscent.HitTest(e.X, e.Y)
            If mtg.RowIndex <> -1 And mtg.ColumnIndex <> -1 Then
                ' Name rows are indices 0, 3, 6, ...; the department and room for the same period
                ' sit at RowIndex + 1 and RowIndex + 2 of this column, which the message lines
                ' below read.
                If mtg.RowIndex Mod 3 = 0 Then
                    If IsDBNull(dgvAbscent.Item(mtg.ColumnIndex, mtg.RowIndex).Value) = False Then
                        ' A name equal to Sub_ExoBD is left to the third block; every other
                        ' non-null name gets a message item.
                        If dgvAbscent.Item(mtg.ColumnIndex, mtg.RowIndex).Value <> Sub_ExoBD Then
                            If mtg.Type = DataGridViewHitTestType.Cell Then
                                dgvAbscent.ContextMenuStrip = mnuCell
                                Dim s As String
                                ' The message opens with the recipient's name as returned by
                                ' GetTeacherNameMinusExtraWords, followed by a dashed separator
                                ' line.
                                s = "Αποστολή μηνύματος προς:" & vbNewLine &
                                    GetTeacherNameMinusExtraWords(dgvAbscent.Item(mtg.ColumnIndex, mtg.RowIndex).Value) & vbNewLine &
                                    "----------------------" & vbNewLine
                                ' A plain name means a substitution. Names with extra words are
                                ' split by their text into a program change (contains Αντί but not
                                ' Παρουσίες) or attendances (contains Παρουσίες). A name with
                                ' extra words matching neither gets only the header.
                                If NameContainsExtraWords(dgvAbscent.Item(mtg.ColumnIndex, mtg.RowIndex).Value.ToString) = False Then
                                    ' The "dddd, dd MMM" format gives weekday name, two-digit day
                                    ' and abbreviated month in the current culture, then
                                    ' upper-cased.
                                    s += DateTimePicker1.Value.ToString("dddd, dd MMM").ToUpper & vbNewLine
                                    s += "ΑΝΑΠΛΗΡΩΣΗ:" & vbNewLine
                                    s += "ΠΕΡΙΟΔΟΣ: " & dgvAbscent.Item(mtg.ColumnIndex, mtg.RowIndex).OwningColumn.HeaderText & vbNewLine
                                    ' The period is the column header text, while department and
                                    ' room come from the two rows below the clicked name.
                                    s += "ΤΜΗΜΑ:    " & dgvAbscent.Item(mtg.ColumnIndex, mtg.RowIndex + 1).Value & vbNewLine
                                    s += "ΑΙΘΟΥΣΑ:  " & dgvAbscent.Item(mtg.ColumnIndex, mtg.RowIndex + 2).Value
                                Else
                                    If dgvAbscent.Item(mtg.ColumnIndex, mtg.RowIndex).Value.ToString.Contains("Αντί") And
                                    Not dgvAbscent.Item(mtg.ColumnIndex, mtg.RowIndex).Value.ToString.Contains("Παρουσίες") Then
                                        s += DateTimePicker1.Value.ToString("dddd, dd MMM").ToUpper & vbNewLine
                                        s += "ΑΛΛΑΓΗ ΠΡΟΓΡΑΜΜΑΤΟΣ:" & vbNewLine
                                        ' Split on Αντί takes the text after the first Αντί and
                                        ' re-prefixes it, so a cell "X Αντί 4" under header "3"
                                        ' gives "ΠΕΡΙΟΔΟΣ: 3 Αντί 4".
                                        s += "ΠΕΡΙΟΔΟΣ: " & dgvAbscent.Item(mtg.ColumnIndex, mtg.RowIndex).OwningColumn.HeaderText & " Αντί" & Split(dgvAbscent.Item(mtg.ColumnIndex, mtg.RowIndex).Value, "Αντί")(1) & vbNewLine
                                        s += "ΤΜΗΜΑ:    " & dgvAbscent.Item(mtg.ColumnIndex, mtg.RowIndex + 1).Value & vbNewLine
                                        s += "ΑΙΘΟΥΣΑ:  " & dgvAbscent.Item(mtg.ColumnIndex, mtg.RowIndex + 2).Value
                                    ElseIf dgvAbscent.Item(mtg.ColumnIndex, mtg.RowIndex).Value.ToString.Contains("Παρουσίες") Then
                                        s += DateTimePicker1.Value.ToString("dddd, dd MMM").ToUpper & vbNewLine
                                        s += "ΠΑΡΟΥΣΙΕΣ:" & vbNewLine
                                        s += "ΠΕΡΙΟΔΟΣ: " & dgvAbscent.Item(mtg.ColumnIndex, mtg.RowIndex).OwningColumn.HeaderText & vbNewLine
                                        s += "ΤΜΗΜΑ:    " & dgvAbscent.Item(mtg.ColumnIndex, mtg.RowIndex + 1).Value & vbNewLine
                                        s += "ΑΙΘΟΥΣΑ:  " & dgvAbscent.Item(mtg.ColumnIndex, mtg.RowIndex + 2).Value
                                    End If
                                End If
                                ' The whole multi-line message becomes a single menu item; the
                                ' second item is a fixed text about informing all substitutes by
                                ' SMS.
                                mnuCell.Items.Add(s)
                                s = "Ενημέρωση με SMS όλων των Αναπληρωτών"
                                mnuCell.Items.Add(s)
                            ElseIf mtg.Type = DataGridViewHitTestType.RowHeader Then
                            ElseIf mtg.Type = DataGridViewHitTestType.ColumnHeader Then
                            End If
                        End If
                    End If
                End If
            End If

            ' Second block: room rows (indices 2, 5, 8, ...), found as (RowIndex + 1) Mod 3 = 0.
            ' Name rows never satisfy this, so it never adds to the first block's menu. Empty room
            ' cells get no menu.
            If mtg.RowIndex <> -1 And mtg.ColumnIndex <> -1 Then
                If (mtg.RowIndex + 1) Mod 3 = 0 Then
                    If IsDBNull(dgvAbscent.Item(mtg.ColumnIndex, mtg.RowIndex).Value) = False Then
                        If dgvAbscent.Item(mtg.ColumnIndex, mtg.RowIndex).Value <> "" Then
                            If mtg.Type = DataGridViewHitTestType.Cell Then
                                ' The clicked cell's position is kept in form-level fields so it
                                ' outlives this handler.
                                mnuColumnIndex = mtg.ColumnIndex
                                mnuRowIndex = mtg.RowIndex
                                ' The teacher is read from column 0 of the row above, the
                                ' department row of the same group; RowIndex is at least 2 here,
                                ' so RowIndex - 1 is always valid.
                                AbTeacher = dgvAbscent.Item(0, mtg.RowIndex - 1).Value
                                dgvAbscent.ContextMenuStrip = mnuCell
                                Dim Subsdate As String = GetDayNameByDate(DateTimePicker1.Value)
                                ' The column index is used directly as the period number, both
                                ' when matching TimeTable_ and when choosing the r<period> column
                                ' in SQL.
                                Dim Subperiod As Int32 = mtg.ColumnIndex
                                ' Rooms where the absent teacher teaches on this weekday and
                                ' period; the first one becomes the suffix " Αντί <room>" appended
                                ' to every room item below, and is also listed as the original
                                ' room.
                                Dim TeacherRooms = (From TimeTable In TimeTable_
                                       Where TimeTable!Day = Subsdate _
                                       And TimeTable!Period = Subperiod _
                                       And TimeTable!TeacherName = AbTeacher _
                                       Select TimeTable!Room)
                                Dim ExtraRoom As String = ""
                                If TeacherRooms.Count > 0 Then
                                    ExtraRoom = " Αντί " & TeacherRooms(0)
                                    mnuCell.Items.Add("Αρχική Αίθουσα")
                                    mnuCell.Items.Add("-------------------")
                                    mnuCell.Items.Add(TeacherRooms(0))
                                End If
                                ' Reads the r-column of this period, so period 3 reads r3, for the
                                ' AbscentTeachers rows of the picked date. CONVERT style 111
                                ' renders AbDate as yyyy/mm/dd to compare with the picker's
                                ' "yyyy/MM/dd" string.
                                Dim strSQL As String = "SELECT FullName, r" & Subperiod & " AS Room " &
                                                        "FROM AbscentTeachers " &
                                                        "WHERE CONVERT(VARCHAR(10),AbDate,111) ='" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "'"
                                Dim dtAbscent As DataTable = RunSqlAccessR(strSQL, -10, 0)
                                ' Only non-empty room entries for that period are kept.
                                Dim AbscentRooms As List(Of Object) = (From at In dtAbscent
                                                                       Where at!Room <> ""
                                                                       Select at!Room).ToList
                                ' όσους από αυτούς τους βάλει στο μενού, καθαρίζουν από τα περιττά, & ψαχνουν στους πρόσκαιρους όσα έχουν π.χ. " Αντί Π3"
                                Dim AbscentRoomsNew As New List(Of String)
                                ' Entries of the form "new Αντί old" are split: the part after "
                                ' Αντί " goes to AbscentRoomsNew and the entry itself is cut to
                                ' the part before.
                                For i = 0 To AbscentRooms.Count - 1
                                    If InStr(AbscentRooms(i), " Αντί") > 0 Then
                                        ' Worked example: for "Π5 Αντί Π3" (length 10) InStr finds
                                        ' " Αντί" at 3, so Right takes 10 - 3 - 5 = 2 characters,
                                        ' "Π3", dropping " Αντί " and all before it.
                                        AbscentRoomsNew.Add(Microsoft.VisualBasic.Right(AbscentRooms(i), AbscentRooms(i).length - InStr(AbscentRooms(i), " Αντί") - 5))
                                        ' Same example: Left keeps the 3 - 1 = 2 characters before
                                        ' the match, "Π5".
                                        AbscentRooms(i) = Microsoft.VisualBasic.Left(AbscentRooms(i), InStr(AbscentRooms(i), " Αντί") - 1)
                                    End If
                                Next
                                ' Available rooms: first the original rooms freed by other
                                ' substitutions, then every distinct room used anywhere on this
                                ' weekday, sorted; a room can appear in both lists.
                                mnuCell.Items.Add("========================")
                                mnuCell.Items.Add("Διαθέσιμες Αίθουσες")
                                mnuCell.Items.Add("-------------------")
                                Dim Rooms As List(Of Object) = (From TimeTable In TimeTable_
                                                               Where TimeTable!Day = Subsdate _
                                                               And TimeTable!Period = Subperiod
                                                               Select TimeTable!Room).Distinct.ToList
                                Dim ExtraRooms As List(Of Object) = (From TimeTable In TimeTable_
                                                                    Where TimeTable!Day = Subsdate
                                                                    Order By TimeTable!Room
                                                                    Select TimeTable!Room).Distinct.ToList
                                For Each room In AbscentRoomsNew
                                    mnuCell.Items.Add(room & ExtraRoom)
                                Next

                                ' Every room item carries the ExtraRoom suffix, which is empty
                                ' when the absent teacher had no room at this period.
                                For Each room In ExtraRooms
                                    mnuCell.Items.Add(room & ExtraRoom)
                                Next


                                mnuCell.Items.Add("========================")
                                mnuCell.Items.Add("Όλες οι Αίθουσες")
                                mnuCell.Items.Add("----------------")
                                ' All rooms: codes from tblExtraRooms_ with RoomLocation 1, then
                                ' every distinct non-empty room in the whole timetable, each with
                                ' the same suffix; rooms present in both lists are shown twice.
                                Dim ExtraRooms2 As List(Of Object) = (From tblExtraRooms In tblExtraRooms_
                                                                      Order By tblExtraRooms!RoomCode
                                                                      Where tblExtraRooms!RoomLocation = 1
                                                                      Select tblExtraRooms!RoomCode).Distinct.ToList
                                For Each room In ExtraRooms2
                                    mnuCell.Items.Add(room & ExtraRoom)
                                Next
                                ' Οι Ολες Αιθουσες ΔΙΑΦΟΡΕΤΙΚΟ
                                Dim ExtraRooms3 As List(Of Object) = (From TimeTable In TimeTable_
                                                                      Where TimeTable!Room <> ""
                                                                      Order By TimeTable!Room
                                                                      Select TimeTable!Room).Distinct.ToList
                                For Each room In ExtraRooms3
                                    mnuCell.Items.Add(room & ExtraRoom)
                                Next
                            End If
                        End If
                    End If
                End If
            End If

            ' Third block: name rows whose value equals Sub_ExoBD, offering teachers instead of
            ' rooms.
            If mtg.RowIndex <> -1 And mtg.ColumnIndex <> -1 Then
                If mtg.RowIndex Mod 3 = 0 Then
                    If IsDBNull(dgvAbscent.Item(mtg.ColumnIndex, mtg.RowIndex).Value) = False Then
                        If dgvAbscent.Item(mtg.ColumnIndex, mtg.RowIndex).Value = Sub_ExoBD Then
                            If mtg.Type = DataGridViewHitTestType.Cell Then
                                mnuColumnIndex = mtg.ColumnIndex
                                mnuRowIndex = mtg.RowIndex
                                ' Unlike the room block, the teacher comes from column 0 of the
                                ' row below (RowIndex + 1), and the department from the clicked
                                ' column of that same row.
                                AbTeacher = dgvAbscent.Item(0, mtg.RowIndex + 1).Value
                                dgvAbscent.ContextMenuStrip = mnuCell
                                Dim Subsdate As String = GetDayNameByDate(DateTimePicker1.Value)
                                Dim Subperiod As Int32 = mtg.ColumnIndex
                                Dim Subdepartment As String = dgvAbscent.Item(mnuColumnIndex, mnuRowIndex + 1).Value
                                ' Timetable entries on this weekday and period for the department
                                ' (TmSynd); since the filter fixes the period, every item reads
                                ' "name Αντί <this period>".
                                Dim TeacherRooms = (From TimeTable In TimeTable_
                                                    Where TimeTable!Day = Subsdate _
                                                    And TimeTable!Period = Subperiod _
                                                    And TimeTable!TmSynd = Subdepartment
                                                    Order By TimeTable!Period
                                                    Select TimeTable!TeacherName, TimeTable!Period)
                                mnuCell.Items.Add("Καθηγητές Ημέρας")
                                mnuCell.Items.Add("-----------------")
                                For Each row In TeacherRooms
                                    mnuCell.Items.Add(row.TeacherName & " Αντί " & row.Period)
                                Next
                                Dim FoundTeacherOnDay As Boolean = False
                                ' True when AbTeacher appears anywhere in TimeTable_, on any day;
                                ' this decides which name supplies the short form and whether
                                ' AbTeacher is listed first.
                                FoundTeacherOnDay = ((From TimeTable In TimeTable_
                                                      Where TimeTable!TeacherName = AbTeacher
                                                      Select TimeTable).Count > 0)
                                If FoundTeacherOnDay Then
                                    ' The short form is the text up to the first letter after the
                                    ' first space, plus a dot, e.g. "Αβγ Δεζ" gives "Αβγ Δ."; a
                                    ' name without a space gives its first character and a dot.
                                    Dim ShortName As String = Microsoft.VisualBasic.Left(AbTeacher, InStr(AbTeacher, " ") + 1) & "."
                                    Dim TeachersDepartment = (From TimeTable In TimeTable_
                                                              Where TimeTable!TmSynd = Subdepartment
                                                              Order By TimeTable!TeacherName
                                                              Select TimeTable!TeacherName).Distinct

                                    mnuCell.Items.Add("==================================")
                                    mnuCell.Items.Add("Όλοι οι Καθηγητές του τμήματος")
                                    mnuCell.Items.Add("-----------------")
                                    ' AbTeacher heads the department list, followed by the
                                    ' department's distinct teachers in name order and then all
                                    ' distinct teachers; AbTeacher may appear again in either
                                    ' list.
                                    mnuCell.Items.Add(AbTeacher & " Αντί " & ShortName)
                                    For Each Teacher In TeachersDepartment
                                        mnuCell.Items.Add(Teacher & " Αντί " & ShortName)
                                    Next
                                    Dim Teachers = (From TimeTable In TimeTable_
                                                    Order By TimeTable!TeacherName
                                                    Select TimeTable!TeacherName).Distinct
                                    mnuCell.Items.Add("==================================")
                                    mnuCell.Items.Add("Όλοι οι Καθηγητές")
                                    mnuCell.Items.Add("-----------------")
                                    For Each Teacher In Teachers
                                        mnuCell.Items.Add(Teacher & " Αντί " & ShortName)
                                    Next
                                Else
                                    ' Here AbTeacher is not in the timetable, so the short form
                                    ' comes from the first distinct teacher of the department
                                    ' instead, and AbTeacher is not put at the top.
                                    Dim TeachersDepartment = (From TimeTable In TimeTable_
                                                              Where TimeTable!TmSynd = Subdepartment
                                                              Order By TimeTable!TeacherName
                                                              Select TimeTable!TeacherName).Distinct
                                    Dim TeacherFirst As Object = (From TimeTable In TimeTable_
                                                              Where TimeTable!TmSynd = Subdepartment
                                                              Select TimeTable!TeacherName).Distinct()(0)
                                    Dim ShortName As String = Microsoft.VisualBasic.Left(TeacherFirst, InStr(TeacherFirst, " ") + 1) & "."
                                    mnuCell.Items.Add("==================================")
                                    mnuCell.Items.Add("Όλοι οι Καθηγητές του τμήματος")
                                    mnuCell.Items.Add("-----------------")
                                    For Each Teacher In TeachersDepartment
                                        mnuCell.Items.Add(Teacher & " Αντί " & ShortName)
                                    Next
                                    ' This all-teachers list leaves out AbTeacher.
                                    Dim Teachers = (From TimeTable In TimeTable_
                                                    Where TimeTable!TeacherName <> AbTeacher
                                                    Order By TimeTable!TeacherName
                                                    Select TimeTable!TeacherName).Distinct
                                    mnuCell.Items.Add("==================================")
                                    mnuCell.Items.Add("Όλοι οι Καθηγητές")
                                    mnuCell.Items.Add("-----------------")
                                    For Each Teacher In Teachers
                                        mnuCell.Items.Add(Teacher & " Αντί " & ShortName)
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Restored after all three blocks, whether or not any of them added items.
            Me.Cursor = Cursors.Default
        End If
    End Sub

End Class
