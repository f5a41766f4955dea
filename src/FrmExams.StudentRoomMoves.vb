Imports System.Data.OleDb
Imports System.Management
Imports Microsoft.Office.Interop

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the context menu from scratch on every right click. A Shift+click keeps the current
    ''' selection and offers only the "move to room" submenu, so several groups can be moved at
    ''' once.
    ''' </summary>
    Private Sub DgvStudentsPerRoom_MouseDown(sender As Object, e As MouseEventArgs) Handles dgvStudentsPerRoom.MouseDown
        Dim col As DataGridViewColumn
        Dim row As DataGridViewRow

        'If it's the right click button then show the ContextMenuStrip for the cell
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Cursor = Cursors.WaitCursor

            ' Cleared first so the entries from the previous click do not pile up.
            Me.dgvStudentsPerRoomContextMenu.Items.Clear()

            ''Detect which cell the mouse is hovering over.
            Dim info As DataGridView.HitTestInfo = Me.dgvStudentsPerRoom.HitTest(e.X, e.Y)
            ' Each room takes six columns, starting just after a column whose index is a multiple
            ' of 6. For example, column 9 walks back to 6, giving start column 7.
            Dim ColIndex As Integer = info.ColumnIndex
            Do While Not ColIndex Mod 6 = 0
                ColIndex = ColIndex - 1
            Loop
            ColIndex = ColIndex + 1

            ' this will not show the context menu on header or when the cell is blank
            If (info.RowIndex <> -1 AndAlso info.ColumnIndex <> -1) And info.ColumnIndex Mod 6 <> 0 Then
                '1. The Code Above is to show the menuStrip
                If info.Type = DataGridViewHitTestType.Cell Then
                    Dim ReturnValue As Integer = -1
                    ' With Shift held, CurrentCell is not reset and the selection survives.
                    ' ReturnValue then stays -1 until the submenu item is added, so that item gets
                    ' index 0.
                    If Not My.Computer.Keyboard.ShiftKeyDown Then
                        'mark that selected cell as currentselected
                        Me.dgvStudentsPerRoom.CurrentCell = Nothing

                        Me.dgvStudentsPerRoom.CurrentCell = Me.dgvStudentsPerRoom.Item(info.ColumnIndex, info.RowIndex)

                        'assign the contextmenustrip to the cell area
                        '2. Bind the contextmenustrip to the cell
                        Me.dgvStudentsPerRoom.ContextMenuStrip = Me.dgvStudentsPerRoomContextMenu

                        ' ReturnValue holds the index of the item just added, so that item can be
                        ' disabled.
                        ReturnValue = ReturnValue + 1
                        Me.dgvStudentsPerRoomContextMenu.Items.Add("Μετακίνηση Δεξιά")
                        ' The room in the last six columns cannot move right.
                        If info.ColumnIndex >= Me.dgvStudentsPerRoom.ColumnCount - 6 Then
                            Me.dgvStudentsPerRoomContextMenu.Items(ReturnValue).Enabled = False
                        End If
                        ReturnValue = ReturnValue + 1
                        Me.dgvStudentsPerRoomContextMenu.Items.Add("Μετακίνηση Αριστερά")
                        ' Column 6 or lower is the first room, which cannot move left.
                        If info.ColumnIndex <= 6 Then
                            Me.dgvStudentsPerRoomContextMenu.Items(ReturnValue).Enabled = False
                        End If
                        ReturnValue = ReturnValue + 1
                        Me.dgvStudentsPerRoomContextMenu.Items.Add("Μετακίνηση σε Νέα Αίθουσα")
                    End If
                    ReturnValue = ReturnValue + 1
                    Me.dgvStudentsPerRoomContextMenu.Items.Add("Μετακίνηση στην Αίθουσα...")
                    Dim ModeMenu = Me.dgvStudentsPerRoomContextMenu.Items(ReturnValue)

                    Dim SubItems() As System.Windows.Forms.ToolStripItem = Nothing

                    For Each col In Me.dgvRooms.Columns
                        If col.CellType = GetType(System.Windows.Forms.DataGridViewComboBoxCell) Then
                            For Each row In Me.dgvRooms.Rows
                                If Not IsNothing(row.Cells(col.Index).Value) Then
                                    ' Reads the dgvRooms column whose name is the clicked room's
                                    ' start column, so the clicked room's own name is left out of
                                    ' the submenu.
                                    If row.Cells(col.Index).Value <> row.Cells(Convert.ToString(ColIndex)).Value Then
                                        If IsNothing(SubItems) Then
                                            ReDim SubItems(0)
                                        Else
                                            ' The array grows by one slot for each listed room.
                                            ReDim Preserve SubItems(SubItems.Length)
                                        End If
                                        SubItems(SubItems.Length - 1) = _
                                            New ToolStripMenuItem(row.Cells(col.Index).Value.ToString, Nothing, _
                                            New System.EventHandler(AddressOf DgvStudentsPerRoomContextMenu_SubItemClicked))
                                    End If
                                End If
                            Next
                        End If
                    Next

                    ' SubItems stays Nothing when no other room name was found, and the submenu is
                    ' left empty.
                    If Not IsNothing(SubItems) Then
                        CType(ModeMenu, ToolStripMenuItem).DropDownItems.AddRange(SubItems)
                    End If
                ElseIf info.Type = DataGridViewHitTestType.RowHeader Then
                ElseIf info.Type = DataGridViewHitTestType.ColumnHeader Then
                End If
            End If

            Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' The first line of the item text selects the move. The "move to room..." entry matches no
    ''' Case because its subitems do the work, yet the cleanup below still runs.
    ''' </summary>
    Private Sub DgvStudentsPerRoomContextMenu_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles dgvStudentsPerRoomContextMenu.ItemClicked
        Dim ColIndex As Integer
        Dim RowIndex As Integer

        ColIndex = Me.dgvStudentsPerRoom.CurrentCell.ColumnIndex
        RowIndex = Me.dgvStudentsPerRoom.CurrentCell.RowIndex

        ' An empty seat has nothing to move. IsDBNull is tested first with OrElse, so the string
        ' comparison never runs on DBNull.
        If IsDBNull(Me.dgvStudentsPerRoom.Item(ColIndex, RowIndex).Value) OrElse Me.dgvStudentsPerRoom.Item(ColIndex, RowIndex).Value = "" Then
            Exit Sub
        End If

        Dim SubStr() As String = Split(e.ClickedItem.Text, vbNewLine)
        Select Case SubStr(0)
            Case "Μετακίνηση Δεξιά"            'MoveSelectedToRight
                MoveSelectedToRight()
            Case "Μετακίνηση Αριστερά"         'MoveSelectedToLeft
                MoveSelectedToLeft()
            Case "Μετακίνηση σε Νέα Αίθουσα"   'MoveSelectedToNewRoom
                MoveSelectedToNewRoom()
        End Select

        ' Runs after any move, because a move can leave a room empty.
        CheckForAndRemoveEmptyRooms()
        SetdgvRoomsWidths()
        AddColorToFacilities()
    End Sub

    ''' <summary>
    ''' Moves a scheduled exam to the date picked from the submenu.
    ''' </summary>
    Private Sub dgvExamTimeTableContextMenu_SubItemClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ColIndex As Integer
        Dim RowIndex As Integer

        ColIndex = Me.dgvExamTimeTable.CurrentCell.ColumnIndex
        RowIndex = Me.dgvExamTimeTable.CurrentCell.RowIndex

        ' Read before the old cell is deleted.
        Dim CurrentLecture As String = Me.dgvExamTimeTable.Item(ColIndex, RowIndex).Value

        Dim NewDateStr As String = sender.ToString
        ' The second space-separated token of the item text is parsed as a date using the current
        ' culture.
        Dim NewDateDt As Date = Convert.ToDateTime(NewDateStr.Split(" "c)(1))

        ' The exam is added at the new date before the old entry is deleted, using the indexes
        ' captured above.
        AddToExamTimeTable(CurrentLecture, NewDateDt, True)
        DeleteScheduledExam(ColIndex, RowIndex)
    End Sub

    ''' <summary>
    ''' Collects the distinct groups in the selected cells, checks that the destination has enough
    ''' free rows, then moves the groups one at a time.
    ''' </summary>
    Private Sub DgvStudentsPerRoomContextMenu_SubItemClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strMessage As String
        Dim Lectures() As String = Nothing
        Dim cell As DataGridViewCell

        'check for selected multiple Lectures
        For Each cell In Me.dgvStudentsPerRoom.SelectedCells
            Dim ColIndex As Integer = cell.ColumnIndex
            Dim CurrentRow As DataGridViewRow = dgvStudentsPerRoom.Rows(cell.RowIndex)
            ' Without this bump, column 0 would walk into negative numbers. VB Mod of a negative
            ' number is never 1, so the loop would not stop.
            If ColIndex = 0 Then ColIndex = ColIndex + 1
            ' Walks back to the room's first column. For example, column 9 becomes 7 and column 6
            ' becomes 1.
            Do While Not ColIndex Mod 6 = 1
                ColIndex = ColIndex - 1
            Loop
            'Get the clicked cell
            Dim CurrentCell As DataGridViewCell = CurrentRow.Cells(ColIndex)
            If Not IsNothing(CurrentCell.Value) And Not IsDBNull(CurrentCell.Value) Then
                If IsNothing(Lectures) Then
                    ReDim Lectures(0)
                    Lectures(0) = CurrentCell.Value
                Else
                    ' Several selected cells in the same seat row count as one group.
                    If Not Lectures.Contains(CurrentCell.Value) Then
                        ReDim Preserve Lectures(Lectures.Length)
                        Lectures(Lectures.Length - 1) = CurrentCell.Value
                    End If
                End If
            End If
        Next

        If Not IsNothing(Lectures) Then
            ' The destination room name is the first line of the submenu text.
            Dim RoomDescription = Split(sender.ToString, vbNewLine)
            Dim DestinationRoom = RoomDescription(0)

            ' Each group needs one free row. If there are too few, the whole move is refused
            ' instead of being done in part.
            If Lectures.Count > getRoomEmptySlots(DestinationRoom) Then
                strMessage = "Δεν υπάρχουν διαθέσιμες θέσεις στην αίθουσα " & DestinationRoom & " για να γίνει η μετακίνηση."
                Call MsgBox(strMessage, MsgBoxStyle.OkOnly, "Αδύνατη μετακίνηση")
            Else
                'Perform the actual move
                For Each SingleLecture In Lectures
                    Dim KeepOn As Boolean = False
                    ' The grid is rescanned for each group, because each move shifts rows.
                    For Each row As DataGridViewRow In Me.dgvStudentsPerRoom.Rows
                        For Each cell In row.Cells
                            Dim ColIndex As Integer = cell.ColumnIndex
                            Dim CurrentRow As DataGridViewRow = Me.dgvStudentsPerRoom.Rows(cell.RowIndex)
                            If ColIndex = 0 Then ColIndex = ColIndex + 1
                            Do While Not ColIndex Mod 6 = 1
                                ColIndex = ColIndex - 1
                            Loop
                            'Get the clicked cell
                            Dim CurrentCell As DataGridViewCell = CurrentRow.Cells(ColIndex)
                            If Not IsDBNull(CurrentCell.Value) Then
                                If CurrentCell.Value = SingleLecture Then
                                    ' CurrentCell is set because MoveSelectedToRoom reads the
                                    ' source room and row from it.
                                    Me.dgvStudentsPerRoom.CurrentCell = Nothing
                                    Me.dgvStudentsPerRoom.CurrentCell = Me.dgvStudentsPerRoom.Item(cell.ColumnIndex, cell.RowIndex)

                                    MoveSelectedToRoom(DestinationRoom)
                                    KeepOn = True
                                    Exit For
                                End If
                            End If
                        Next cell
                        ' Only the first matching row is moved for each group.
                        If KeepOn Then Exit For
                    Next row
                Next
            End If

            ' Also runs when the move was refused.
            CheckForAndRemoveEmptyRooms()
            SetdgvRoomsWidths()
            AddColorToFacilities()
        End If
    End Sub

    ''' <summary>
    ''' Moves the selected row into the nearest room to the right that has an empty row. Each room
    ''' in between passes one row on to its right neighbour.
    ''' </summary>
    Private Sub MoveSelectedToRight()
        Cursor = Cursors.WaitCursor

        Dim ColIndex As Integer
        Dim RowIndex As Integer

        ColIndex = Me.dgvStudentsPerRoom.CurrentCell.ColumnIndex
        RowIndex = Me.dgvStudentsPerRoom.CurrentCell.RowIndex

        'find current room's  starting col
        Do While Not ColIndex Mod 6 = 0
            ColIndex = ColIndex - 1
        Loop
        ColIndex = ColIndex + 1

        Dim FoundColIndex As Boolean = False
        Dim RightColIndex As Integer = ColIndex
        ' ThereIsVacancy stays True while no room to the right has an empty row. It is set to
        ' False when one is found.
        Dim ThereIsVacancy As Boolean = True
        'Find the next vacant Room
        'We stop searching at ColumnCount - 7 cause the last room is always empty
        Do While Not FoundColIndex And RightColIndex <= Me.dgvStudentsPerRoom.ColumnCount - 7
            ' Steps one room (6 columns) at a time. The loop ends with RightColIndex at the start
            ' of the first room that has an empty row.
            RightColIndex = RightColIndex + 6
            For j As Integer = 0 To Room_Vacancies - 1
                If IsDBNull(Me.dgvStudentsPerRoom.Item(RightColIndex, j).Value) OrElse Me.dgvStudentsPerRoom.Item(RightColIndex, j).Value = "" Then
                    ThereIsVacancy = False
                    FoundColIndex = True
                    Exit For
                End If
            Next
        Loop

        If ThereIsVacancy Then
            MsgBox("Δεν υπάρχουν κενές θέσεις στα Δεξιά." & vbNewLine & "Η μετακίνηση δεν μπορεί να πραγματοποιηθεί.", vbOKOnly + vbInformation, "Αδύνατη μετακίνηση")
            Cursor = Cursors.Default
            Exit Sub
        End If

        'StartIndex == The starting ColumnIndex of the current selected Room
        'RightColIndex == the start of the next Room to the right the next vacant seat
        'RowIndex == The current row
        Do While RightColIndex > ColIndex
            'For all rows starting from bottom up find the first non-empty cell
            For c As Integer = Room_Vacancies - 1 To 1 Step -1
                If Not (IsDBNull(Me.dgvStudentsPerRoom.Item(RightColIndex, c - 1).Value) OrElse Me.dgvStudentsPerRoom.Item(RightColIndex, c - 1).Value = "") Then
                    'We found a non-empty cell
                    'Move all element x one place down
                    For Col As Integer = 0 To 5
                        Me.dgvStudentsPerRoom.Item(RightColIndex + Col, c).Value = Me.dgvStudentsPerRoom.Item(RightColIndex + Col, c - 1).Value
                    Next
                End If
            Next

            'Copy the current Room's emements one Room to the right
            For Col As Integer = 0 To 5
                ' The arriving row goes to row 0 of the receiving room.
                Me.dgvStudentsPerRoom.Item(RightColIndex + Col, 0).Value = Me.dgvStudentsPerRoom.Item(RightColIndex - 6 + Col, RowIndex).Value
            Next

            RightColIndex = RightColIndex - 6
            If RightColIndex >= ColIndex Then
                'First Seat
                'by now
                'RightStartIndex == The starting columnIndex of the current selected Room
                'now we need to check to see whether there is an empty place at the first seat of each subsequent Room, after the one we just moved
                For c As Integer = RowIndex To Room_Vacancies - 2
                    If Not (IsDBNull(Me.dgvStudentsPerRoom.Item(RightColIndex, c + 1).Value) OrElse Me.dgvStudentsPerRoom.Item(RightColIndex, c + 1).Value = "") Then
                        'We found a non-empty cell
                        'Move all element x one place down
                        For Col As Integer = 0 To 5
                            Me.dgvStudentsPerRoom.Item(RightColIndex + Col, c).Value = Me.dgvStudentsPerRoom.Item(RightColIndex + Col, c + 1).Value
                        Next
                    Else
                        Exit For
                    End If
                Next

                'Then Clean the rest of the last seat of each Room just moved
                For c As Integer = 0 To Room_Vacancies - 2
                    If IsDBNull(Me.dgvStudentsPerRoom.Item(RightColIndex, c + 1).Value) OrElse Me.dgvStudentsPerRoom.Item(RightColIndex, c + 1).Value = "" Then
                        For Col As Integer = 0 To 5
                            Me.dgvStudentsPerRoom.Item(RightColIndex + Col, c).Value = Nothing
                        Next
                        Exit For
                    End If
                Next

                ' If the room was full, no empty row stopped the loop above, so the leftover copy
                ' sits in the last row.
                If Not (IsDBNull(Me.dgvStudentsPerRoom.Item(RightColIndex, Room_Vacancies - 1).Value) OrElse Me.dgvStudentsPerRoom.Item(RightColIndex, Room_Vacancies - 1).Value = "") Then
                    'Clean the last seat of each Room just moved and is left empty by the previous moving
                    For Col As Integer = 0 To 5
                        Me.dgvStudentsPerRoom.Item(RightColIndex + Col, Room_Vacancies - 1).Value = Nothing
                    Next
                End If
            End If
        Loop

        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Moves the selected row into the nearest room to the left that has an empty row. Each room in
    ''' between passes one row on to its left neighbour.
    ''' </summary>
    Private Sub MoveSelectedToLeft()
        Cursor = Cursors.WaitCursor

        Dim ColIndex As Integer
        Dim RowIndex As Integer

        ColIndex = Me.dgvStudentsPerRoom.CurrentCell.ColumnIndex
        RowIndex = Me.dgvStudentsPerRoom.CurrentCell.RowIndex

        'find current room's  starting col
        Do While Not ColIndex Mod 6 = 0
            ColIndex = ColIndex - 1
        Loop
        ColIndex = ColIndex + 1

        Dim FoundColIndex As Boolean = False
        Dim LeftColIndex As Integer = ColIndex
        Dim ThereIsVacancy As Boolean = True
        'Find the previous vacant Room
        Do While Not FoundColIndex And LeftColIndex >= 6
            LeftColIndex = LeftColIndex - 6
            For j As Integer = 0 To Room_Vacancies - 1
                If IsDBNull(Me.dgvStudentsPerRoom.Item(LeftColIndex, j).Value) OrElse Me.dgvStudentsPerRoom.Item(LeftColIndex, j).Value = "" Then
                    ThereIsVacancy = False
                    FoundColIndex = True
                    Exit For
                End If
            Next
        Loop

        If ThereIsVacancy Then
            MsgBox("Δεν υπάρχουνκενές θέσεις στα Αριστερά." & vbNewLine & "Η μετακίνηση δεν μπορεί να πραγματοποιηθεί.", vbOKOnly + vbInformation, "Αδύνατη μετακίνηση")
            Cursor = Cursors.Default
            Exit Sub
        End If

        'StartIndex == The starting ColumnIndex of the current selected Room
        'LeftColIndex == the start of the next Room to the Left the next vacant seat (If there was one)
        'RowIndex == The current row
        Do While LeftColIndex < ColIndex
            'For all rows starting from top down find the next available seat
            For c As Integer = 0 To Room_Vacancies - 1
                ' The arriving row fills the first empty row, which is the end of the packed room,
                ' not row 0.
                If IsDBNull(Me.dgvStudentsPerRoom.Item(LeftColIndex, c).Value) OrElse Me.dgvStudentsPerRoom.Item(LeftColIndex, c).Value = "" Then
                    'We found a next available seat
                    'Move all element x one place up
                    For Col As Integer = 0 To 5
                        Me.dgvStudentsPerRoom.Item(LeftColIndex + Col, c).Value = Me.dgvStudentsPerRoom.Item(LeftColIndex + 6 + Col, RowIndex).Value
                    Next
                    Exit For
                End If
            Next

            LeftColIndex = LeftColIndex + 6
            'Now check again to see if there is enough room (at the first seat of each subsequent Room) so that we can move the next Room to the Left
            'Take care!!! After each move of a Room to the Left, all the following Rooms are bubbled up one place (and thus their seats at the First Seat as well)
            'So that's why the following "for" loop starts from "RowIndex" since the only thing that matters here is for the exact RowIndex we are to check the next few Rooms
            'For Each Room after this we check, it is posible to have already been bubbled up.
            For d As Integer = RowIndex To Room_Vacancies - 2
                If Not (IsDBNull(Me.dgvStudentsPerRoom.Item(LeftColIndex, d + 1).Value) OrElse Me.dgvStudentsPerRoom.Item(LeftColIndex, d + 1).Value = "") Then
                    'We found a non-empty cell
                    'Move all elements in this columns of rows d+1 to d+1 one place up
                    For Col As Integer = 0 To 5
                        Me.dgvStudentsPerRoom.Item(LeftColIndex + Col, d).Value = Me.dgvStudentsPerRoom.Item(LeftColIndex + Col, d + 1).Value
                    Next
                Else
                    'We did not find a non-empty cell
                    Exit For
                End If
            Next

            'Make sure everyone in the First Seat of each Room just moved is at least one place empty
            For c As Integer = 0 To Room_Vacancies - 2
                'After all the bubbling up from the right of the following Rooms
                If IsDBNull(Me.dgvStudentsPerRoom.Item(LeftColIndex, c + 1).Value) OrElse Me.dgvStudentsPerRoom.Item(LeftColIndex, c + 1).Value = "" Then
                    ' Clears the leftover copy just above the first empty row.
                    For Col As Integer = 0 To 5
                        Me.dgvStudentsPerRoom.Item(LeftColIndex + Col, c).Value = Nothing
                    Next
                    Exit For
                End If
            Next
            'Finally delete any mess we did at the last seat of the last Room we moved
            For Col As Integer = 0 To 5
                ' After giving up one row, the last row of the room is either the leftover copy or
                ' already empty, so it is cleared without a check.
                Me.dgvStudentsPerRoom.Item(LeftColIndex + Col, Room_Vacancies - 1).Value = Nothing
            Next
        Loop

        Cursor = Cursors.Default
    End Sub

    Private Sub MoveSelectedToNewRoom()
        AddNewRoom()
    End Sub

    ''' <summary>
    ''' Moves the selected row to row 0 of NewRoom, then closes the gap in the source room.
    ''' Intermediate rooms are not touched.
    ''' </summary>
    Private Sub MoveSelectedToRoom(ByVal NewRoom As String)
        Cursor = Cursors.WaitCursor

        Dim ColIndex As Integer
        Dim RowIndex As Integer

        ColIndex = Me.dgvStudentsPerRoom.CurrentCell.ColumnIndex
        RowIndex = Me.dgvStudentsPerRoom.CurrentCell.RowIndex

        'find current room's  starting col
        Do While Not ColIndex Mod 6 = 0
            ColIndex = ColIndex - 1
        Loop
        ColIndex = ColIndex + 1

        'Find the exact col to move to
        Dim MoveColIndex As Integer = 0

        'Find the col Index of the room to move the selected cell(s) to.
        For Each col As DataGridViewColumn In Me.dgvRooms.Columns
            If col.CellType = GetType(System.Windows.Forms.DataGridViewComboBoxCell) Then
                For Each row As DataGridViewRow In Me.dgvRooms.Rows
                    If Not IsNothing(row.Cells(col.Index).Value) Then
                        If row.Cells(col.Index).Value = NewRoom Then
                            ' The dgvRooms column name is read as the room's start column in
                            ' dgvStudentsPerRoom. The last match wins.
                            MoveColIndex = col.Name
                        End If
                    End If
                Next
            End If
        Next

        'Check to see if the room we want to move the selected cell(s) to is already full
        Dim FoundColFull As Boolean = True
        'Find the next vacant Room
        For j As Integer = 0 To Room_Vacancies - 1
            ' The room is full only if no row in it is empty.
            If IsDBNull(Me.dgvStudentsPerRoom.Item(MoveColIndex, j).Value) OrElse Me.dgvStudentsPerRoom.Item(MoveColIndex, j).Value = "" Then
                FoundColFull = False
                Exit For
            End If
        Next

        If FoundColFull Then
            MsgBox("Η Αίθουσα " & NewRoom & " είναι γεμάτη." & vbNewLine & "Η μετακίνηση δεν μπορεί να πραγματοποιηθεί.", vbOKOnly + vbInformation, "Αδύνατη μετακίνηση")
            Cursor = Cursors.Default
            Exit Sub
        End If

        'The room we move to is greater than the one we are moving. Move the seats to just one col to the right
        'Assuming that t kenii sira tou prospektikou dest room einai idio me tis allis kai an den iparxei fullharei, dime an iparxei parapanw kenos xoros sti selida.
        'For all rows starting from bottom up find the first non-empty cell
        For c As Integer = Room_Vacancies - 1 To 1 Step -1
            If Not (IsDBNull(Me.dgvStudentsPerRoom.Item(MoveColIndex, c - 1).Value) OrElse Me.dgvStudentsPerRoom.Item(MoveColIndex, c - 1).Value = "") Then
                'We found a non-empty cell
                'Move all element x one place down
                For Col As Integer = 0 To 5
                    Me.dgvStudentsPerRoom.Item(MoveColIndex + Col, c).Value = Me.dgvStudentsPerRoom.Item(MoveColIndex + Col, c - 1).Value
                Next
            End If
        Next

        'Copy the current Room's emements one Room to the right
        'so that we can have space in the first place of the first row of the destination room
        For Col As Integer = 0 To 5
            Me.dgvStudentsPerRoom.Item(MoveColIndex + Col, 0).Value = Me.dgvStudentsPerRoom.Item(ColIndex + Col, RowIndex).Value
        Next

        'First Seat
        'by now
        'RightStartIndex == The starting columnIndex of the current selected Room
        'now we need to check to see whether there is an empty place at the first seat of each subsequent Room, after the one we just moved
        For c As Integer = RowIndex To Room_Vacancies - 2
            If Not (IsDBNull(Me.dgvStudentsPerRoom.Item(ColIndex, c + 1).Value) OrElse Me.dgvStudentsPerRoom.Item(ColIndex, c + 1).Value = "") Then
                'We found a non-empty cell
                'Move all element x one place down
                For Col As Integer = 0 To 5
                    Me.dgvStudentsPerRoom.Item(ColIndex + Col, c).Value = Me.dgvStudentsPerRoom.Item(ColIndex + Col, c + 1).Value
                Next
            Else
                Exit For
            End If
        Next

        'Then Clean the rest of the last seat of each Room just moved
        For c As Integer = 0 To Room_Vacancies - 2
            If IsDBNull(Me.dgvStudentsPerRoom.Item(ColIndex, c + 1).Value) OrElse Me.dgvStudentsPerRoom.Item(ColIndex, c + 1).Value = "" Then
                For Col As Integer = 0 To 5
                    Me.dgvStudentsPerRoom.Item(ColIndex + Col, c).Value = Nothing
                Next
                Exit For
            End If
        Next

        If Not (IsDBNull(Me.dgvStudentsPerRoom.Item(ColIndex, Room_Vacancies - 1).Value) OrElse Me.dgvStudentsPerRoom.Item(ColIndex, Room_Vacancies - 1).Value = "") Then
            'Clean the last seat of each Room just moved
            For Col As Integer = 0 To 5
                Me.dgvStudentsPerRoom.Item(ColIndex + Col, Room_Vacancies - 1).Value = Nothing
            Next
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns the number of free rows in Room. This relies on rows being packed, so everything
    ''' after the first empty row counts as free.
    ''' </summary>
    Private Function getRoomEmptySlots(ByVal Room As String) As Integer
        ' This value is always overwritten below.
        Dim ReturnValue As Integer = 20
        Dim MoveColIndex As Integer = 0

        'Find the col Index of the room to move the selected cell(s) to.
        For Each col As DataGridViewColumn In Me.dgvRooms.Columns
            If col.CellType = GetType(System.Windows.Forms.DataGridViewComboBoxCell) Then
                For Each row As DataGridViewRow In Me.dgvRooms.Rows
                    If Not IsNothing(row.Cells(col.Index).Value) Then
                        If row.Cells(col.Index).Value = Room Then
                            MoveColIndex = col.Name
                        End If
                    End If
                Next
            End If
        Next

        'Check for empty slots
        Dim i As Integer
        For i = 0 To Room_Vacancies - 1
            If IsDBNull(Me.dgvStudentsPerRoom.Item(MoveColIndex, i).Value) OrElse Me.dgvStudentsPerRoom.Item(MoveColIndex, i).Value = "" Then
                'There is an empty slot.
                'Exit the for loop.
                Exit For
            End If
        Next

        ' A completed For leaves i equal to Room_Vacancies, giving 0 free rows. For example, with
        ' 20 rows and the first empty row at 15, the result is 5.
        ReturnValue = Room_Vacancies - i

        Return ReturnValue
    End Function
End Class
