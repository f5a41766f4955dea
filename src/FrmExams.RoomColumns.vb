' Keeps the room columns of two grids in step: dgvStudentsPerRoom gives each room six columns,
' starting at index 1, and dgvRooms gives each room a combo column named after that room's first
' column and a text column named after its sixth. Columns in both grids are found by names equal
' to their index strings, so every add or remove renames the columns after it to keep that link.
' Widths in dgvRooms come from the matching dgvStudentsPerRoom columns. Changes on the
' student-parameters tab are also reloaded when the tab appears and offered for saving when it is
' hidden.
Imports Melvirel.MyModule
Imports System.Net.Mail
Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A room is counted as empty when its first column (ff) is blank or DBNull in every row from 0
    ''' to Room_Vacancies - 1. If Room_Vacancies is 0, no room is recorded.
    ''' </summary>
    Private Sub CheckForAndRemoveEmptyRooms()

        Dim NewArray() As Integer = Nothing
        Dim ff As Integer
        'SEARCH FOR EMPTY ROOMS --> ROOM WITH ONLY ZERO STUDENTS
        For ff = 1 To dgvStudentsPerRoom.ColumnCount - 1 Step 6
            Dim b As Boolean
            b = True


            'We will check if every seat is empty for all rooms

            For i = 0 To Room_Vacancies - 1

                If Not (IsDBNull(dgvStudentsPerRoom.Item(ff, i).Value) OrElse dgvStudentsPerRoom.Item(ff, i).Value = "") Then
                    'LW ALLIWS 8A YPARXEI KENO
                    b = False
                    Exit For
                End If

                ' Only after the last seat is found empty too is the room empty.
                If b AndAlso i = Room_Vacancies - 1 Then
                    'ALLIW EINAI MONA KENOI KAI TO 0
                    If IsNothing(NewArray) Then
                        ReDim NewArray(0)
                    Else
                        ' Grows the array by one slot and keeps the room start indexes already
                        ' stored.
                        ReDim Preserve NewArray(NewArray.Length)
                    End If
                    NewArray(NewArray.Length - 1) = ff
                    Exit For


                End If
            Next

        Next
        If Not IsNothing(NewArray) Then
            ' The rooms are removed from the last one back, so the columns of a room still to be
            ' removed have not shifted yet.
            For Each item In NewArray.Reverse()
                ' RemoveAt always uses the same index because each removal shifts the next column
                ' into it. This takes out all six columns of the room.
                For kk = item To item + 5
                    dgvStudentsPerRoom.Columns.RemoveAt(item)
                Next
                dgvRooms.Columns.Remove(CStr(item))
                dgvRooms.Columns.Remove(CStr(item + 5))

                ' Example: with rooms at 1, 7 and 13, removing room 7 moves columns 13–18 down to
                ' 7–12, and they are renamed "7"–"12".
                For y = item To dgvStudentsPerRoom.ColumnCount - 1
                    dgvStudentsPerRoom.Columns(y).Name = CStr(y)
                Next

                For hh = item To dgvStudentsPerRoom.ColumnCount - 1 Step 6
                    ' Continuing that example, dgvRooms columns "13" and "18" become "7" and "12".
                    ' This keeps the name link with the student grid.
                    dgvRooms.Columns(CStr(hh + 6)).Name = CStr(hh)
                    dgvRooms.Columns(CStr(hh + 6 + 5)).Name = CStr(hh + 5)

                Next

            Next

        End If

    End Sub
    Private Sub AddNewRoom()
        Dim bb As Integer = dgvStudentsPerRoom.ColumnCount
        ' The loop's upper bound is read once, before any column is added. So exactly six columns
        ' are added. Example: with 13 columns, "13" to "18" are added.
        For qq = bb To (dgvStudentsPerRoom.ColumnCount + 5)
            dgvStudentsPerRoom.Columns.Add(CStr(qq), CStr(qq))
        Next
        'We also need to add a row to dgvRooms
        CreateSingleRoom()
        'Moving students to this new room
        MoveSelectedToRoom(CStr(dgvRooms.Rows(0).Cells(CStr(dgvStudentsPerRoom.ColumnCount - 6)).Value))

        'Setting widths
        SetdgvRoomsWidths()
    End Sub

    Private Sub CreateSingleRoom()

        'Heare we have just added to columns to dgvStudentsPerRoom
        Dim lasttablenumber As Integer = dgvStudentsPerRoom.ColumnCount - 1
        ' Example: after AddNewRoom makes 19 columns, the last index is 18, so the new room starts
        ' at 13. Its pair in dgvRooms is named "13" and "18".
        Dim SingleRoomNumber = lasttablenumber - 5

        'Adding column
        Dim col0 As New DataGridViewComboBoxColumn
        With col0


            .DataPropertyName = CStr(SingleRoomNumber)
            .HeaderText = CStr(SingleRoomNumber)
            .Name = CStr(SingleRoomNumber)

        End With
        dgvRooms.Columns.Add(col0)

        Dim col1 As New DataGridViewTextBoxColumn
        With col1


            .DataPropertyName = CStr(SingleRoomNumber + 5)
            .HeaderText = CStr(SingleRoomNumber + 5)
            .Name = CStr(SingleRoomNumber + 5)

        End With
        dgvRooms.Columns.Add(col1)
        SetdgvRoomsWidths()
        'And filling it
        FillRooms()

        Dim ExcludedK() As String = GetExcludedRooms()

        Dim DtAvailableRooms As DataTable = GetAvailableRooms(ExcludedK)
        Dim CurrentRoom As String = ""

        ' The new room defaults to the first available room with a non-empty name. If none exists,
        ' the default stays "".
        For Each row As DataRow In DtAvailableRooms.Rows
            If row("Room") <> "" Then
                CurrentRoom = row("Room")
                Exit For
            End If
        Next

        For Each col As DataGridViewColumn In dgvRooms.Columns
            If col.CellType = GetType(DataGridViewComboBoxCell) Then

                For Each row As DataGridViewRow In dgvRooms.Rows
                    ' Fills only blank combo cells, in every combo column, so rooms already chosen
                    ' are kept.
                    If row.Cells(col.Index).Value = "" Then
                        row.Cells(col.Index).Value = CurrentRoom
                    End If

                Next
            End If
        Next

    End Sub
    Private Sub CreatedgvRooms()

        Dim lasttablenumber As Integer = dgvStudentsPerRoom.ColumnCount - 1

        'First delete all columns
        For y = 0 To dgvRooms.ColumnCount - 1
            ' Count is read once at the loop start, so removing index 0 repeatedly clears every
            ' column.
            dgvRooms.Columns.RemoveAt(0)
        Next
        dgvRooms.Columns.Add("0", "A/A")
        ' Builds one combo and text pair per room: 1/6, 7/12, 13/18 and so on.
        For i = 1 To lasttablenumber Step 6
            Dim col0 As New DataGridViewComboBoxColumn
            With col0


                .DataPropertyName = CStr(i)
                .HeaderText = CStr(i)
                .Name = CStr(i)

            End With
            dgvRooms.Columns.Add(col0)

            Dim col1 As New DataGridViewTextBoxColumn
            With col1


                .DataPropertyName = CStr(i + 5)
                .HeaderText = CStr(i + 5)
                .Name = CStr(i + 5)

            End With
            dgvRooms.Columns.Add(col1)

        Next
        ' Adds the single row that holds the room selections.
        dgvRooms.Rows.Add()
        SetdgvRoomsWidths()
        FillRooms()

    End Sub
    Private Sub SetdgvRoomsWidths()
        Dim lasttablenumber As Integer = dgvStudentsPerRoom.ColumnCount - 1
        Dim SecColCounter As Integer = 0
        dgvRooms.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        dgvRooms.Columns(0).Width = dgvStudentsPerRoom.Columns(0).Width
        ' Each room's combo column spans its first five student columns. Example: five 30-pixel
        ' columns give a width of 150. The sixth column is matched one-to-one and painted black in
        ' both grids.
        For i = 1 To lasttablenumber Step 6
            Dim temp As Integer = 0
            For j = 1 To 5
                SecColCounter += 1
                temp += dgvStudentsPerRoom.Columns(SecColCounter).Width
            Next
            ' Skips the sixth column so the counter lands on the next room's first column.
            SecColCounter += 1

            dgvRooms.Columns(CStr(i)).Width = temp
            dgvRooms.Columns(CStr(i + 5)).Width = dgvStudentsPerRoom.Columns(CStr(i + 5)).Width
            dgvStudentsPerRoom.Columns(CStr(i + 5)).DefaultCellStyle.BackColor = Color.Black
            dgvRooms.Columns(CStr(i + 5)).DefaultCellStyle.BackColor = Color.Black
        Next
        dgvStudentsPerRoom.Columns(0).Frozen = True
        dgvRooms.Columns(0).Frozen = True

    End Sub

    Private Sub DgvSubjectProperties_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvSubjectProperties.DataError
        ' Only this exact exception message gets a friendly warning about the expected HH:mm time
        ' format. Because the event is handled, other data errors pass without any message.
        If e.Exception.Message = "String was not recognized as a valid DateTime." Then
            MsgBox("Η ώρα δεν είναι έγκυρη." & vbNewLine & "Έγκυρη θεωρείται η μορφή ΗΗ:mm.", MsgBoxStyle.Critical, "Σφάλμα")

        End If

    End Sub


    Private Sub TabPage6_VisibleChanged(sender As Object, e As EventArgs) Handles TabPage6.VisibleChanged
        If TabPage6.Visible Then

            Me.Cursor = Cursors.WaitCursor
            'PRWTA KLEINW TO FORM GIA ALLAGES SXOLEIWN - EDW KANW REFRESH DEDOMENA
            tblExams_TimeTable_ = RunSqlAccessR("SELECT * FROM tblExams_TimeTable", -10, 0)
            'TO ENNOW GIATI DEN PREPEI NA SYMBAINEI allagh tou table-> na mporoun 2 xristes na allaksoun 2 table apo to idio table kai na xaloun allages, gia aytoy kanw Lock sthn arxh ths parameterskai sto TabPage6.VisibleChanged
            LoadStudentParameters()
            ' Marks the freshly loaded rows as unchanged, so the later GetChanges check finds only
            ' the user's edits.
            dgvStudentParameters.DataSource.AcceptChanges()



            AddColorToFacilities_StudentParameters(-1)


            Me.Cursor = Cursors.Default
        Else
            If Not IsNothing(dgvStudentParameters.DataSource) Then
                Dim dt As DataTable
                ' Only modified rows are checked, and GetChanges returns Nothing when there are
                ' none. Added or deleted rows do not trigger the prompt.
                dt = dgvStudentParameters.DataSource.GetChanges(DataRowState.Modified)
                If Not IsNothing(dt) Then
                    If MsgBox("Υπάρχουν αλλαγές που δεν έχετε αποθηκεύσει." & vbNewLine _
                           & "Θέλετε να αποθηκεύσετε τις αλλαγές;", MsgBoxStyle.Information Or MsgBoxStyle.YesNo, "Αποθήκευση") = MsgBoxResult.Yes Then
                        ' Reuses the save button's handler, passing no sender or event arguments.
                        CmdSaveStudentParameters_Click(Nothing, Nothing)

                    End If
                End If

            End If

        End If

    End Sub

End Class
