''' <summary>
''' Lets the user query the timetable rows in TimeTable_ in three ways: which rooms are free in a
''' chosen period on the date picker's weekday, which day/period slots a chosen room has free, or
''' what a room's lessons are on the chosen day. Load fills the room and period combos from distinct
''' timetable values with their change handlers detached, then reattaches them. Picking a period or
''' date runs cmbPeriod_SelectedIndexChanged, which fills dgvFreeRoom. Picking a room runs
''' cmbRoom_SelectedIndexChanged, which fills dgvFreePeriod according to the checked radio button.
''' Radio changes hide old results and rerun the matching query, and printing sends whichever grid
''' is visible to dgvPrint.
''' </summary>
Public Class frmTTRooms
#Region "Hide Results Procedure"
    ''' <summary>
    ''' Hides both result grids, their labels and the reserve button, so results from an earlier
    ''' selection are not left on screen while a new one is made.
    ''' </summary>
    Private Sub HideResults()
        dgvFreeRoom.Visible = False
        lblRooms.Visible = False
        dgvFreePeriod.Visible = False
        lblPeriodoi.Visible = False
        cmdReserve.Visible = False
    End Sub
#End Region

#Region "Control Dropdown, Gotfocus"
    ''' <summary>
    ''' Shared by the room, period and date dropdowns: opening any of them clears the shown results,
    ''' because they will no longer match the new selection.
    ''' </summary>
    Private Sub cmbPeriod_DropDown(sender As Object, e As EventArgs) Handles cmbRoom.DropDown, cmbPeriod.DropDown, DateTimePicker1.DropDown
        HideResults()
    End Sub
    ''' <summary>
    ''' Focusing the period combo or the date picker switches to free-room mode, and that radio's
    ''' CheckedChanged handler recomputes the results for the current period.
    ''' </summary>
    Private Sub cmbPeriod_GotFocus(sender As Object, e As EventArgs) Handles cmbPeriod.GotFocus, DateTimePicker1.GotFocus
        rbFreeRoom.Checked = True
    End Sub
    Private Sub cmbRoom_GotFocus(sender As Object, e As EventArgs) Handles cmbRoom.GotFocus
        ' Free-period mode is chosen only when neither room-based mode is checked, so an existing
        ' room-program choice is kept.
        If rbFreePeriod.Checked = False And rbRoomProgram.Checked = False Then
            rbFreePeriod.Checked = True
        End If
    End Sub

#End Region

    Private Sub frmRooms_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Dates are compared as yyyy/MM/dd strings, so only the day counts and the time is
        ' ignored. The ValueChanged handler is detached while the date is set, so the free-room
        ' query does not run before the combos are filled.
        If DateTimePicker1.Value.ToString("yyyy/MM/dd") <> GetDateTimeFromSQLServer().ToString("yyyy/MM/dd") Then
            RemoveHandler DateTimePicker1.ValueChanged, AddressOf cmbPeriod_SelectedIndexChanged
            DateTimePicker1.Value = GetDateTimeFromSQLServer()
            AddHandler DateTimePicker1.ValueChanged, AddressOf cmbPeriod_SelectedIndexChanged
        End If

        ' Detached so that binding DataSource and resetting SelectedIndex below do not fire the
        ' query handlers; both are reattached at the end of Load.
        RemoveHandler cmbPeriod.SelectedIndexChanged, AddressOf cmbPeriod_SelectedIndexChanged
        RemoveHandler cmbRoom.SelectedIndexChanged, AddressOf cmbRoom_SelectedIndexChanged

        ' cmbRoom
        Dim RoomsTable As DataTable
        ' Distinct non-empty room values sorted by room, copied into a one-column string table
        ' that the combo binds to.
        Dim DistinctRoomss = (From TimeTable In TimeTable_
                            Where TimeTable!Room.ToString.Length > 0
                            Order By TimeTable!Room
                            Select TimeTable!Room).Distinct
        RoomsTable = New DataTable
        RoomsTable.Columns.Add("Room", System.Type.GetType("System.String"))

        For Each RoomName In DistinctRoomss
            Dim datarRow As DataRow = RoomsTable.NewRow
            datarRow("Room") = RoomName
            RoomsTable.Rows.Add(datarRow)
        Next

        With cmbRoom
            .DataSource = RoomsTable
            .DisplayMember = "Room"
            .ValueMember = "Room"
            ' Index -1 leaves no room selected, so the room query does nothing until the user
            ' picks one.
            .SelectedIndex = -1
        End With


        'cmbPeriod
        Dim DistinctPeriods = (From TimeTable In TimeTable_
                               Order By TimeTable!Period
                             Select TimeTable!Period).Distinct
        ' The RoomsTable variable is reused for a new Period table; unlike the room list, the
        ' period list also takes rows that have no room.
        RoomsTable = New DataTable
        RoomsTable.Columns.Add("Period", System.Type.GetType("System.String"))

        For Each PeriodName In DistinctPeriods
            Dim datarRow As DataRow = RoomsTable.NewRow
            datarRow("Period") = PeriodName
            RoomsTable.Rows.Add(datarRow)
        Next

        With cmbPeriod
            .DataSource = RoomsTable
            .DisplayMember = "Period"
            .ValueMember = "Period"
            .SelectedIndex = -1
        End With
        ' The radio caption shows the day name for the picker's date;
        ' cmbPeriod_SelectedIndexChanged refreshes it whenever the period or date changes.
        rbRoomProgram.Text = "Πρόγραμμα Αίθουσας (" & GetDayNameByDate(DateTimePicker1.Value.ToString("yyyy/MM/dd")) & ")"

        AddHandler cmbPeriod.SelectedIndexChanged, AddressOf cmbPeriod_SelectedIndexChanged
        AddHandler cmbRoom.SelectedIndexChanged, AddressOf cmbRoom_SelectedIndexChanged
    End Sub

    'cmbPeriod.SelectedIndexChanged                                                   
#Region "cmbPeriod_SelectedIndexChanged"
    ''' <summary>
    ''' Also runs on every date change, and again from rbFreeRoom_CheckedChanged; nothing is
    ''' computed while cmbPeriod.Text is empty.
    ''' </summary>
    Private Sub cmbPeriod_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPeriod.SelectedIndexChanged, DateTimePicker1.ValueChanged
        rbRoomProgram.Text = "Πρόγραμμα Αίθουσας (" & GetDayNameByDate(DateTimePicker1.Value.ToString("yyyy/MM/dd")) & ")"
        If cmbPeriod.Text <> "" Then

            ' Every distinct non-empty room across the whole timetable; these rooms are the
            ' candidates, and sorting happens later.
            Dim UsedRooms = (From TimeTable In TimeTable_
                            Where TimeTable!Room.ToString.Length > 0
                            Select TimeTable!Room).Distinct.ToList

            Dim RoomsTable As DataTable
            Dim DistinctRoomss = UsedRooms
            RoomsTable = New DataTable
            RoomsTable.Columns.Add("Room", System.Type.GetType("System.String"))

            For Each RoomName In DistinctRoomss
                Dim datarRow As DataRow = RoomsTable.NewRow
                datarRow("Room") = RoomName
                RoomsTable.Rows.Add(datarRow)
            Next


            Dim gr As New System.Globalization.CultureInfo("el-Gr", True)
            Dim CheckDate = DateTimePicker1.Value.ToShortDateString
            Dim varDate As DateTime
            varDate = Date.ParseExact(CheckDate, "d/M/yyyy", gr)
            ' Weekday with Sunday first returns 1 to 7, while DayNames is indexed from Sunday at
            ' 0, hence the minus one. A Monday gives 2, so index 1, the Greek name for Monday,
            ' which must equal the text in the Day column for rows to match.
            Dim GreekDayofWeek = Weekday(CheckDate, FirstDayOfWeek.Sunday)
            Dim Day = gr.DateTimeFormat.DayNames(GreekDayofWeek - 1)


            ' Rows with a room on this day and period; grouping by room, day and period and then
            ' flattening back out yields each matching row's room, so a room may repeat, which
            ' does not affect the Contains test below.
            Dim UsedRoomsByDayPeriod = (From TimeTable In TimeTable_
                                       Where TimeTable!Room.ToString.Length > 0 And TimeTable!Day = Day And TimeTable!Period = cmbPeriod.Text
                                        Select TimeTable).GroupBy(Function(TimeTable) New With {Key TimeTable!Room, Key TimeTable!Day, Key TimeTable!Period},
                                         Function(A, Group) New With {A.Room, A.Day, A.Period, Group}).SelectMany(Function(A) A.Group, Function(A, B) B!Room).ToList

            ' Free rooms are the candidates not booked in this day and period, sorted by name.
            ' With rooms A, B and C, and only B booked in period 3 that day, the grid shows A and
            ' C.
            Dim AllRooms = (From RoomRow In RoomsTable
                              Where Not UsedRoomsByDayPeriod.Contains(RoomRow!Room)
                              Order By RoomRow!Room
                              Select RoomRow!Room)


            Dim DiathesimesAithouses As DataTable
            DiathesimesAithouses = New DataTable
            DiathesimesAithouses.Columns.Add("Διαθέσιμες Αίθουσες", System.Type.GetType("System.String"))

            For Each RoomName In AllRooms
                Dim datarRow As DataRow = DiathesimesAithouses.NewRow
                datarRow("Διαθέσιμες Αίθουσες") = RoomName
                DiathesimesAithouses.Rows.Add(datarRow)
            Next

            dgvFreeRoom.DataSource = DiathesimesAithouses
            dgvFreeRoom.AutoResizeColumns()
            dgvFreeRoom.Visible = True
            ' The count comes from the grid's RowCount after binding.
            lblRooms.Text = "Υπάρχουν " & dgvFreeRoom.RowCount & " διαθέσιμες αίθουσες."
            dgvFreeRoom.Visible = True
            lblRooms.Visible = True
            ' The reserve button is moved under whichever grid is showing.
            cmdReserve.Left = dgvFreeRoom.Left
            cmdReserve.Visible = True

        End If
    End Sub
#End Region
    ''' <summary>
    ''' Free-period mode lists the day/period slots where the room has no lesson; the other mode
    ''' lists the room's lessons on the picker's weekday.
    ''' </summary>
    Private Sub cmbRoom_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRoom.SelectedIndexChanged
        If cmbRoom.Text <> "" Then
            If rbFreePeriod.Checked Then

                ' Every distinct day and period pair in the whole timetable, from any room, taken
                ' as the set of slots that exist.
                Dim UsedPeriodsDaysByRoom = TimeTable_.AsEnumerable.GroupBy(Function(TimeTable) New With {Key TimeTable!Day, Key TimeTable!Period},
                                         Function(A, Group) New With {A.Day, A.Period, Group}).SelectMany(Function(A) A.Group, Function(A, B) New With {Key B!Day, Key B!Period}).Distinct


                Dim DaysTable As DataTable
                DaysTable = New DataTable
                DaysTable.Columns.Add("Day", System.Type.GetType("System.String"))
                DaysTable.Columns.Add("Period", System.Type.GetType("System.Int32"))

                For Each DayPeriodName In UsedPeriodsDaysByRoom
                    Dim datarRow As DataRow = DaysTable.NewRow
                    datarRow("Day") = DayPeriodName.Day
                    datarRow("Period") = DayPeriodName.Period
                    DaysTable.Rows.Add(datarRow)
                Next

                ' Slots booked for the room, as Day and Period joined into one string; each
                ' DaysTable row is joined the same way below, so a day plus period 3 is dropped
                ' when the room has a lesson then.
                Dim UsedPeriodsDays = (From TimeTable In TimeTable_
                                       Where TimeTable!Room = cmbRoom.Text
                                        Select TimeTable!Day & TimeTable!Period).ToList

                ' Monday to Thursday, by their Greek names, sort as 1 to 4 and any other day as 5;
                ' within a day, slots sort by period as a number, because DaysTable stores Period
                ' as Int32, so 2 comes before 10.
                Dim AllDaysPeriods = (From DayPeriodRow In DaysTable
                                      Where Not UsedPeriodsDays.Contains(DayPeriodRow!Day & DayPeriodRow!Period)
                                      Order By IIf(DayPeriodRow!Day = "Δευτέρα", 1, IIf(DayPeriodRow!Day = "Τρίτη", 2, IIf(DayPeriodRow!Day = "Τετάρτη", 3, IIf(DayPeriodRow!Day = "Πέμπτη", 4, 5)))), DayPeriodRow!Period
                                      Select New With {Key DayPeriodRow!Day, Key DayPeriodRow!Period})

                Dim FreeDaysPeriods As DataTable
                FreeDaysPeriods = New DataTable
                FreeDaysPeriods.Columns.Add("Μέρα", System.Type.GetType("System.String"))
                FreeDaysPeriods.Columns.Add("Περίοδος", System.Type.GetType("System.Int32"))

                For Each DayPeriodName In AllDaysPeriods
                    Dim datarRow As DataRow = FreeDaysPeriods.NewRow
                    datarRow("Μέρα") = DayPeriodName.Day
                    datarRow("Περίοδος") = DayPeriodName.Period
                    FreeDaysPeriods.Rows.Add(datarRow)
                Next

                dgvFreePeriod.DataSource = FreeDaysPeriods
                dgvFreePeriod.AutoResizeColumns()
                dgvFreePeriod.Visible = True
                lblPeriodoi.Text = "Υπάρχουν " & dgvFreePeriod.RowCount & " διαθέσιμες περίοδοι."
                dgvFreePeriod.Visible = True
                lblPeriodoi.Visible = True
                cmdReserve.Left = dgvFreePeriod.Left
                cmdReserve.Visible = True

            Else
                ' Day name from GetDayNameByDate for the picker's date; it filters the Day column
                ' and appears in the label.
                Dim Day As String
                Day = GetDayNameByDate(DateTimePicker1.Value)

                ' With one day filtered, the day ordering key is the same for every row, so the
                ' lessons end up ordered by period.
                Dim UsedDaysPeriodsByRoom = (From TimeTable In TimeTable_
                                            Where TimeTable!Room = cmbRoom.Text And TimeTable!Day = Day
                                            Order By IIf(TimeTable!Day = "Δευτέρα", 1, IIf(TimeTable!Day = "Τρίτη", 2, IIf(TimeTable!Day = "Τετάρτη", 3, IIf(TimeTable!Day = "Πέμπτη", 4, 5)))), TimeTable!Period
                                             Select TimeTable!Period, TimeTable!TeacherName, TimeTable!Subject, TimeTable!TmSynd)


                Dim UsedDaysPeriodsByRoomTable As DataTable
                UsedDaysPeriodsByRoomTable = New DataTable
                UsedDaysPeriodsByRoomTable.Columns.Add("Περίοδος", System.Type.GetType("System.Int32"))
                UsedDaysPeriodsByRoomTable.Columns.Add("Καθηγητής", System.Type.GetType("System.String"))
                UsedDaysPeriodsByRoomTable.Columns.Add("Μάθημα", System.Type.GetType("System.String"))
                UsedDaysPeriodsByRoomTable.Columns.Add("Τμήμα/Συνδιδασκαλία", System.Type.GetType("System.String"))

                For Each DayPeriodName In UsedDaysPeriodsByRoom
                    Dim datarRow As DataRow = UsedDaysPeriodsByRoomTable.NewRow
                    datarRow("Περίοδος") = DayPeriodName.Period
                    datarRow("Καθηγητής") = DayPeriodName.TeacherName
                    datarRow("Μάθημα") = DayPeriodName.Subject
                    ' The grid shows the result of GetRightTmSynd for the teacher, the date and
                    ' the row's TmSynd value, not the raw TmSynd value.
                    Dim RightTmSynd As String = GetRightTmSynd(DayPeriodName.TeacherName, DateTimePicker1.Value, DayPeriodName.TmSynd)
                    datarRow("Τμήμα/Συνδιδασκαλία") = RightTmSynd
                    UsedDaysPeriodsByRoomTable.Rows.Add(datarRow)
                Next

                dgvFreePeriod.DataSource = UsedDaysPeriodsByRoomTable
                dgvFreePeriod.AutoResizeColumns()
                dgvFreePeriod.Visible = True
                lblPeriodoi.Text = "Πρόγραμμα για την αίθουσα: " & cmbRoom.Text & " για τη μέρα " & Day
                dgvFreePeriod.Visible = True
                lblPeriodoi.Visible = True
                cmdReserve.Left = dgvFreePeriod.Left
                ' This mode lists booked lessons rather than free slots, so the reserve button is
                ' hidden.
                cmdReserve.Visible = False
            End If
        End If
        ' Applied even when no room is selected, so the grid fills its width after
        ' AutoResizeColumns.
        dgvFreePeriod.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
    End Sub
    'Check Unchek rbFreeRoom 
    Private Sub rbFreeRoom_CheckedChanged(sender As Object, e As EventArgs) Handles rbFreeRoom.CheckedChanged
        ' CheckedChanged also fires when this button loses its check, so work is done only when it
        ' becomes checked; the query is rerun only if a period is selected.
        If rbFreeRoom.Checked = True Then
            Cursor = Cursors.WaitCursor
            dgvFreePeriod.Visible = False
            lblPeriodoi.Visible = False
            HideResults()
            If cmbPeriod.SelectedIndex <> -1 Then
                cmbPeriod_SelectedIndexChanged(cmbPeriod, Nothing)
            End If
            Cursor = Cursors.Default
        End If
    End Sub
    'Check Unchek rbFreePeriod 
    Private Sub rbFreePeriod_CheckedChanged(sender As Object, e As EventArgs) Handles rbFreePeriod.CheckedChanged, rbRoomProgram.CheckedChanged
        ' One handler serves both room modes; each branch acts only for the checked button, and
        ' cmbRoom_SelectedIndexChanged reads rbFreePeriod to decide what to list.
        If rbFreePeriod.Checked = True Then
            Cursor = Cursors.WaitCursor
            dgvFreeRoom.Visible = False
            lblRooms.Visible = False
            HideResults()
            If cmbRoom.SelectedIndex <> -1 Then
                cmbRoom_SelectedIndexChanged(cmbRoom, Nothing)
            End If
            Cursor = Cursors.Default
        End If
        If rbRoomProgram.Checked = True Then
            Cursor = Cursors.WaitCursor
            dgvFreeRoom.Visible = False
            lblRooms.Visible = False
            HideResults()
            If cmbRoom.SelectedIndex <> -1 Then
                cmbRoom_SelectedIndexChanged(cmbRoom, Nothing)
            End If
            Cursor = Cursors.Default
        End If
    End Sub

#Region "cmdPrint_Click"
    Private Sub cmdPrint_Click(sender As Object, e As EventArgs) Handles cmdPrint.Click
        ' dgvFreePeriod is checked first, so it is printed when visible; the title follows the
        ' radio mode. dgv2Print_Title and dgv2Print are set before dgvPrint is called.
        If dgvFreePeriod.Visible Then
            If rbFreePeriod.Checked Then
                dgv2Print_Title = "Η αίθουσα " & cmbRoom.Text & " είναι διαθέσιμη τις παρακάτω μέρες και περιόδους"
            Else
                dgv2Print_Title = "Πρόγραμμα για την αίθουσα: " & cmbRoom.Text & " για τη μέρα " & MyModule.GetDayNameByDate(DateTimePicker1.Value)
            End If
            dgv2Print = dgvFreePeriod
            dgvPrint("Landscape")
        ElseIf dgvFreeRoom.Visible Then
            ' The day in this title comes from formatting the date with "dddd" under the current
            ' culture, not from GetDayNameByDate.
            dgv2Print_Title = "Διαθέσιμες Αίθουσες " & DateTimePicker1.Value.ToString("dddd") & " Περίοδος: " & cmbPeriod.Text
            dgv2Print = dgvFreeRoom
            dgvPrint("Landscape")
        Else
            MsgBox("Δεν υπάρχουν δεδομένα για εκτύπωση", MsgBoxStyle.OkOnly, "Προειδοποίηση")
        End If
    End Sub
#End Region

    Private Sub dgv_DataSourceChanged(sender As Object, e As EventArgs) Handles dgvFreeRoom.DataSourceChanged, dgvFreePeriod.DataSourceChanged
        ' sender is late-bound, so the one handler serves both grids, and each switches to Fill
        ' whenever a new table is bound.
        sender.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
    End Sub

    Private Sub cmdReserve_Click(sender As Object, e As EventArgs) Handles cmdReserve.Click
        MsgBox("Η λειτουργία Κράτηση Αίθουσας είναι υπο κατασκευή", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Υπο Κατασκευή")
    End Sub
End Class
