''' <summary>
''' Lets a user edit the special duties of one teacher, passed to the constructor, as a vertical
''' list of duty rows built at run time. Each row has a numbered label and a duty combo named
''' cbDuty_N__1, and choosing a duty can add combos to its right named cbDuty_N__2, __3 and so on,
''' holding a class, room or sex. Cb1_SelectedIndexChanged grows, shrinks and moves these rows and
''' columns. It then refills every combo through AddValuesToDownCombo and AddValuesToRightCombo,
''' which hide values already used elsewhere. Load rebuilds the rows from tblExtraDuties by driving
''' the same handler. CmdSave_Click replaces the teacher's stored rows with what the combos show.
''' </summary>
Public Class frmAddSpecialDuties
    ''' <summary>
    ''' Set by SetIsDirty and cleared only after a save; FormClosing asks before discarding changes
    ''' only while it is True.
    ''' </summary>
    Dim is_Dirty As Boolean = False

    ''' <summary>
    ''' Every combo name is this prefix, the row number, "__" and the position in the row, for
    ''' example cbDuty_3__2 for the first class combo of row 3. All the Mid/IndexOf parsing below
    ''' depends on this shape, so a prefix without "_" or with "__" in it would break it.
    ''' </summary>
    Dim CtrlNamePrefix As String = "cbDuty_"
    Dim LabelNamePrefix As String = "lblDutyTitle_"
    Dim LabelText As String = "Καθήκον "
    ''' <summary>
    ''' Together with PreviousSelectedCombo, written by Cb1_Click and read by the reselect check in
    ''' Cb1_SelectedIndexChanged.
    ''' </summary>
    Dim PreviousSelectedIndex As Integer
    Dim PreviousSelectedCombo As Object = Nothing
    ''' <summary>
    ''' Running position for the next control to add. X is reset to this margin for each new row in
    ''' Load, and Y moves down by Spac plus the control height.
    ''' </summary>
    Dim LftMrg As Integer = 50 ' Left Margin
    Dim Spac As Integer = 20
    Dim X As Integer = LftMrg
    Dim Y As Integer
    ''' <summary>
    ''' Holds the teacher name exactly as given; each SQL string below doubles its single quotes
    ''' before putting it inside quotes.
    ''' </summary>
    Dim TeacherToAddDuties As String = ""
    ''' <summary>
    ''' Reread from the Settings table at the start of every selection change. It controls whether
    ''' classes taken by other teachers are hidden and whether a type 2 duty may get more than one
    ''' class.
    ''' </summary>
    Dim AllowMoreThanOneClassPerYT As Boolean = False

    Sub New(Teacher As String)
        InitializeComponent()
        TeacherToAddDuties = Teacher
    End Sub

    ''' <summary>
    ''' Walks the control tree recursively and hooks TextBox, DataGridView and ComboBox change
    ''' events to SetIsDirty. Only controls that exist when it runs are hooked, and Load calls it
    ''' last, so the selections that Load makes while rebuilding stored duties do not mark the form
    ''' changed.
    ''' </summary>
    Private Sub AddDirtyEvent(ctrl As System.Windows.Forms.Control)
        Dim thisCtrl As Control
        For Each thisCtrl In ctrl.Controls
            'check if control is textbox
            If TypeOf thisCtrl Is TextBox Then
                Dim txt As TextBox = DirectCast(thisCtrl, TextBox)
                AddHandler txt.TextChanged, AddressOf SetIsDirty
            End If

            'check if control is datagridview
            If TypeOf thisCtrl Is DataGridView Then
                Dim dgv As DataGridView = DirectCast(thisCtrl, DataGridView)
                AddHandler dgv.CellValueChanged, AddressOf SetIsDirty
            End If

            'check if control is combobox
            If TypeOf thisCtrl Is ComboBox Then
                Dim cbo As ComboBox = DirectCast(thisCtrl, ComboBox)
                AddHandler cbo.SelectedIndexChanged, AddressOf SetIsDirty
            End If

            'recursive call if control has child control
            If thisCtrl.Controls.Count > 0 Then
                AddDirtyEvent(thisCtrl)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Marks the form changed and adds "(*)" to the caption once; the check on the last three
    ''' characters stops the marker from piling up on repeated edits.
    ''' </summary>
    Private Sub SetIsDirty(sender As System.Object, e As System.EventArgs)
        is_Dirty = True
        If Strings.Right(Me.Text, 3) <> "(*)" Then
            Me.Text = Me.Text & "(*)"
        End If
    End Sub

    ''' <summary>
    ''' Asks only when there are unsaved changes. Answering No sets e.Cancel and keeps the form
    ''' open, while Yes lets it close and drops the edits.
    ''' </summary>
    Private Sub FrmAddSpecialDuties_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If is_Dirty = True Then
            If MsgBox("Υπάρχουν αλλαγές που δεν έχουν αποθηκευτεί." & vbCrLf &
                        "Σίγουρα θέλετε να κλείσετε το παράθυρο χωρίς να αποθηκευτούν οι αλλαγές;",
                        MsgBoxStyle.Information Or MsgBoxStyle.YesNo, "Αποθήκευση") = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds row 1, then replays the teacher's stored duties by setting combo values. Each
    ''' assignment fires Cb1_SelectedIndexChanged, which adds the next empty row or right combo, and
    ''' the loops below find those new controls by taking the highest numbers. For example, with
    ''' stored type 5 and classes A1 and A2, row 1 gets 5, which creates cbDuty_1__2 and row 2. A1
    ''' then goes into __2, creating __3, and A2 goes into __3.
    ''' </summary>
    Private Sub FrmAddSpecialDuties_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Visible = False
        CopyTabletblExtraRooms_()
        Me.Cursor = Cursors.WaitCursor
        ' Row 1 starts one gap below the designer's Label1.
        Y = Label1.Top + Label1.Height + Spac
        X = LftMrg

        Dim LT1 As New Label
        With LT1
            .Name = LabelNamePrefix & 1
            .Text = LabelText & 1 & ":"
            .Location = New Point(X, Y)
            .Size = New Size(90, 25)
        End With
        X += (LT1.Width + Spac)
        Controls.Add(LT1)

        Dim CB1 As New ComboBox
        With CB1
            ' Row 1's duty combo; DropDownList means Text can only be set to an existing item,
            ' which the class replay below relies on.
            .Name = CtrlNamePrefix & 1 & "__" & 1
            .Location = New Point(X, Y)
            .Size = New Size(260, 25)
            .AutoCompleteMode = AutoCompleteMode.SuggestAppend
            .AutoCompleteSource = AutoCompleteSource.ListItems
            .DropDownStyle = ComboBoxStyle.DropDownList
        End With
        ' Only duty combos (position 1) get the Click handler, because only they take part in the
        ' reselect check.
        AddHandler CB1.SelectedIndexChanged, AddressOf Cb1_SelectedIndexChanged
        AddHandler CB1.Click, AddressOf Cb1_Click

        Y += (Spac + CB1.Height)
        Controls.Add(CB1)
        AddValuesToDownCombo(CB1)

        'Connecting to Access Database
        Dim RunSqlCommand As String
        ' Reads every stored duty of this teacher; -10 and 0 are passed to RunSqlAccessR as they
        ' stand.
        RunSqlCommand = "SELECT * FROM tblExtraDuties" _
            & " WHERE dtTeacherName='" & Replace(TeacherToAddDuties, "'", "''") & "';"
        Dim dsTeachDuties As DataTable
        dsTeachDuties = RunSqlAccessR(RunSqlCommand, -10, 0)
        If dsTeachDuties.Rows.Count > 0 Then
            ' One pass of the outer loop per distinct stored duty type; each value is cast to
            ' Integer by the For Each.
            Dim DistinctTypes As IEnumerable(Of Object) = (From dt In dsTeachDuties
                                                           Select dt("dtType")).Distinct
            For Each Item As Integer In DistinctTypes

                Dim TeacherDuties = (From dts In dsTeachDuties
                                     Where dts("dtTeacherName") = TeacherToAddDuties And dts("dtType") = Item
                                     Select dts("dtClass"))

                ' Finds the highest row number in use. After the previous type was replayed, that
                ' row is the empty trailing row its selection created, so each type lands in a new
                ' row.
                Dim MaxComboNum As Integer = 0
                For Each ctrl As Control In Controls
                    If TypeOf ctrl Is ComboBox Then
                        Dim ComboName As String = DirectCast(ctrl, ComboBox).Name
                        Dim CtrlNum As Integer = CInt(Mid(ComboName,
                                                  ComboName.IndexOf("_") + Len("_") + 1,
                                                  ComboName.IndexOf("__") - (ComboName.IndexOf("_") + 1)))
                        If CtrlNum > MaxComboNum Then MaxComboNum = CtrlNum
                    End If
                Next
                For Each ctrl As Control In Controls
                    If TypeOf ctrl Is ComboBox Then
                        Dim ComboName As String = DirectCast(ctrl, ComboBox).Name
                        Dim CtrlNum As Integer = CInt(Mid(ComboName,
                                                  ComboName.IndexOf("_") + Len("_") + 1,
                                                  ComboName.IndexOf("__") - (ComboName.IndexOf("_") + 1)))
                        If CtrlNum = MaxComboNum Then
                            ' Setting SelectedValue fires the selection handler, which creates
                            ' this row's first right combo (unless the type takes none) and the
                            ' next empty row.
                            DirectCast(ctrl, ComboBox).SelectedValue = Item
                            ' Only the first stored class of the type is tested before the right
                            ' combos are filled. A duty without a class is saved with an empty
                            ' dtClass, which fills nothing.
                            If IsDBNull(TeacherDuties(0)) = False AndAlso TeacherDuties(0) <> "" Then
                                ' For each stored class, finds the highest position in this row,
                                ' which is the empty combo the previous selection added, and
                                ' writes the class there. Setting Text selects the matching item
                                ' and fires the handler again, which appends the next empty combo.
                                For Each St As String In TeacherDuties
                                    Dim ItemNum As Integer = 0
                                    For Each cc As Control In Controls
                                        If TypeOf cc Is ComboBox Then
                                            Dim org_Item_Name As String = DirectCast(cc, ComboBox).Name
                                            Dim ItemIterator As Integer =
                                                CInt(Mid(org_Item_Name,
                                                         org_Item_Name.IndexOf("_") + Len("_") + 1,
                                                         org_Item_Name.IndexOf("__") - (org_Item_Name.IndexOf("_") + 1)))
                                            If ItemIterator = CtrlNum Then
                                                Dim TempItemNum As Int32 = CInt(Mid(org_Item_Name,
                                                                                org_Item_Name.IndexOf("__") + Len("__") + 1))
                                                If TempItemNum > ItemNum Then ItemNum = TempItemNum
                                            End If
                                        End If
                                    Next
                                    ' Controls(name) looks up the combo by its exact name built
                                    ' from the prefix, row and highest position found above.
                                    Dim BCB As ComboBox = DirectCast(Controls(CtrlNamePrefix & CtrlNum & "__" & ItemNum), ComboBox)
                                    BCB.Text = St
                                Next
                            End If
                        End If
                    End If
                Next
            Next
        End If

        ' Hooked only now, so the replay above leaves is_Dirty False.
        AddDirtyEvent(Me)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Fills a duty combo with the duties the current user may assign and removes duties already
    ''' chosen in other rows. It keeps the current choice by its Κωδικός value. The handler is
    ''' detached while rebinding so that filling does not fire Cb1_SelectedIndexChanged again.
    ''' </summary>
    Private Sub AddValuesToDownCombo(CurrentCombo As ComboBox)
        Me.Cursor = Cursors.WaitCursor
        Dim privileges As Integer
        ' With no stored user GUID the form is closed, and privileges stays at its default of 0
        ' for the rest of the method.
        If My.Settings.xGUID = "" Then
            MsgBox("Ο χρήστης δεν βρέθηκε" & vbCrLf & "Επικοινωνήστε με το διαχειριστή του προγράμματος",
                   MsgBoxStyle.Critical,
                   "Κρίσιμο Σφάλμα")
            Me.Close()
        Else
            Dim RowSelect = "xGUID='" & My.Settings.xGUID & "'"
            ' Takes the first user row whose xGUID matches; an empty result would make UserRows(0)
            ' throw.
            Dim UserRows As DataRow() = tblUsers_.Select(RowSelect)
            privileges = CType(UserRows(0)("userPrivilages"), Integer)
        End If
        Dim TempTable As New DataTable()
        TempTable.Columns.Add("Καθήκον", Type.GetType("System.String"))
        TempTable.Columns.Add("Κωδικός", Type.GetType("System.Int32"))

        Dim row As DataRow = TempTable.NewRow()

        ' Keys 1, 2, 3, 6, 8 and 16 are restricted; every other SpDt entry is offered to everyone.
        For Each SpecialDuties In SpDt
            Dim key As Integer = SpecialDuties.key
            Dim value As String = SpecialDuties.value
            If Not {1, 2, 3, 6, 8, 16}.Contains(key) Then
                row = TempTable.NewRow()
                row("Καθήκον") = value
                row("Κωδικός") = key
                TempTable.Rows.Add(row)
            End If
        Next

        '0	Admin
        '1	Σύμβουλος Καθηγητών
        '2	Δόκιμος Σύμβουλος Καθηγητών
        '3	Υποδιευθυντής - Πρόγραμμα
        '4	Καθηγητής
        '5	Γραμματεία

        Select Case privileges
            ' Adds back restricted keys by privilege level: 0 gets all six, 1 and 2 get all but 8,
            ' 3 and 4 get only 3, and 5 gets 2, 6 and 8. Any other privilege value adds none.
            Case 0 'Admin
                For Each SpecialDuties In SpDt
                    Dim key As Integer = SpecialDuties.key
                    Dim value As String = SpecialDuties.value
                    If {1, 2, 3, 6, 8, 16}.Contains(key) Then
                        row = TempTable.NewRow()
                        row("Καθήκον") = value
                        row("Κωδικός") = key
                        TempTable.Rows.Add(row)
                    End If
                Next
            Case 1, 2 'Σύμβουλος Καθηγητών, Δόκιμος Σύμβουλος Καθηγητών
                For Each SpecialDuties In SpDt
                    Dim key As Integer = SpecialDuties.key
                    Dim value As String = SpecialDuties.value
                    If {1, 2, 3, 6, 16}.Contains(key) Then
                        row = TempTable.NewRow()
                        row("Καθήκον") = value
                        row("Κωδικός") = key
                        TempTable.Rows.Add(row)
                    End If
                Next
            Case 3 'Υποδιευθυντής - Πρόγραμμα
                For Each SpecialDuties In SpDt
                    Dim key As Integer = SpecialDuties.key
                    Dim value As String = SpecialDuties.value
                    If {3}.Contains(key) Then
                        row = TempTable.NewRow()
                        row("Καθήκον") = value
                        row("Κωδικός") = key
                        TempTable.Rows.Add(row)
                    End If
                Next
            Case 4 'Καθηγητής
                For Each SpecialDuties In SpDt
                    Dim key As Integer = SpecialDuties.key
                    Dim value As String = SpecialDuties.value
                    If {3}.Contains(key) Then
                        row = TempTable.NewRow()
                        row("Καθήκον") = value
                        row("Κωδικός") = key
                        TempTable.Rows.Add(row)
                    End If
                Next
            Case 5 'Γραμματεία
                For Each SpecialDuties In SpDt
                    Dim key As Integer = SpecialDuties.key
                    Dim value As String = SpecialDuties.value
                    If {2, 6, 8}.Contains(key) Then
                        row = TempTable.NewRow()
                        row("Καθήκον") = value
                        row("Κωδικός") = key
                        TempTable.Rows.Add(row)
                    End If
                Next
        End Select

        ' CStr of an empty selection gives Nothing, which leads to SelectedValue 0 below. The
        ' value is restored as the Int32 of the Κωδικός column.
        Dim CurValue As String = CStr(CurrentCombo.SelectedValue)
        Dim CurrComboName As String = CurrentCombo.Name
        Dim CurrComboFirst As Integer = CInt(Mid(CurrComboName,
                                    CurrComboName.IndexOf("_") + Len("_") + 1,
                                    CurrComboName.IndexOf("__") - (CurrComboName.IndexOf("_") + 1)))

        ' Removes from this list the duty chosen in every other row, so each duty type can appear
        ' in only one row. For example, if cbDuty_1__1 holds 5, refreshing cbDuty_2__1 drops the
        ' row with Κωδικός=5. Rows with no choice give 0 and are skipped, and row numbers above
        ' 255 are never checked.
        For i As Integer = 1 To 255
            If i = CurrComboFirst Then Continue For 'Don't examine the i = CurrComboFirst Combo
            If Controls.Find(CtrlNamePrefix & i & "__" & 1, True).Count > 0 Then
                Dim Val As Integer = CType(DirectCast(Controls(CtrlNamePrefix & i & "__" & 1), ComboBox).SelectedValue, Integer)
                If Val <> 0 Then
                    Dim s As String = "Κωδικός=" & Val & ""
                    Dim FoundRows As DataRow() = TempTable.Select(s)

                    For Each found In FoundRows
                        TempTable.Rows.Remove(found)
                    Next
                End If
            End If
        Next

        ' Rebinding changes the selection, so the handler is detached first to avoid recursion and
        ' reattached after the old value is put back.
        RemoveHandler CurrentCombo.SelectedIndexChanged, AddressOf Cb1_SelectedIndexChanged
        CurrentCombo.DataSource = TempTable
        CurrentCombo.DisplayMember = "Καθήκον"
        CurrentCombo.ValueMember = "Κωδικός"
        If IsNothing(CurValue) = True Then
            CurrentCombo.SelectedValue = 0
        Else
            CurrentCombo.SelectedValue = CInt(CurValue)
        End If
        AddHandler CurrentCombo.SelectedIndexChanged, AddressOf Cb1_SelectedIndexChanged
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Fills a right combo with the values allowed for its row's duty. For duty 8 these are rooms,
    ''' for 16 the two sex values, and for any other duty the classes. Each entry is numbered from 1
    ''' in list order, under a placeholder with key 0. Values chosen in the row's other right combos
    ''' are removed. The key is only a list position, and CmdSave_Click stores the displayed Text
    ''' instead.
    ''' </summary>
    Private Sub AddValuesToRightCombo(ByVal CurrentCombo As ComboBox)
        Me.Cursor = Cursors.WaitCursor

        Dim RunSqlCommand As String
        ' Duties of all other teachers, used to hide classes or rooms they already hold for the
        ' same duty.
        RunSqlCommand = "SELECT * FROM tblExtraDuties" _
            & " WHERE dtTeacherName<>'" & Replace(TeacherToAddDuties, "'", "''") & "';"
        Dim dsTeachDuties As DataTable
        dsTeachDuties = RunSqlAccessR(RunSqlCommand, -10, 0)

        'Current SpecialDuty in ComboBox Duty
        Dim CurSpecDuty As Integer = -1
        ' Finds this row's duty by looking for a position-1 combo whose name, minus the trailing
        ' position, equals this combo's name minus its position. For example, cbDuty_3__1 and
        ' cbDuty_3__12 both give cbDuty_3__, so row 3's duty is used. If none matches, it stays
        ' -1.
        For Each CtrlC As Control In Controls
            If TypeOf CtrlC Is ComboBox Then
                Dim comboName As String = DirectCast(CtrlC, ComboBox).Name
                Dim CtrlNum As Integer = CInt(Mid(comboName, comboName.IndexOf("__") + Len("__") + 1))
                If CtrlNum = 1 Then
                    Dim CtrlName As Integer =
                    CInt(Mid(CurrentCombo.Name, CurrentCombo.Name.IndexOf("__") + Len("__") + 1))
                    Dim CtrlNameLenghth As Integer = CtrlNum.ToString.Length
                    Dim CtrlNameLenghth2 As Integer = CtrlName.ToString.Length
                    If Strings.Left(comboName, comboName.Length - CtrlNameLenghth) = Strings.Left(CurrentCombo.Name, CurrentCombo.Name.Length - CtrlNameLenghth2) Then
                        CurSpecDuty = CInt(DirectCast(CtrlC, ComboBox).SelectedValue)
                    End If
                End If
            End If
        Next

        Dim DistinctType As List(Of Object)
        ' When more than one class per duty is allowed, DtInd is False, the Where rejects every
        ' row, and nothing is hidden for being held by another teacher.
        Dim DtInd As Boolean = Not AllowMoreThanOneClassPerYT
        DistinctType = (From C In dsTeachDuties
                        Where C("dtType") = CurSpecDuty And DtInd
                        Select C("dtClass")).ToList

        'Add All Valid Classes
        Dim DistinctTypeOrdered_ = (From Students In Students_
                                    Join StudentChoices In StudentChoices_
                                    On Students("StudentID") Equals StudentChoices("StudentID")
                                    Where (Students("Class").ToString.Length > 0) And Not DistinctType.Contains(Students("Class"))
                                    Order By Students("Class"))
        ' Candidate classes come from Students_ joined with StudentChoices_ on StudentID, so only
        ' classes of students with at least one choice row appear. Empty classes and classes in
        ' DistinctType are dropped, and the rest are sorted and made distinct.
        Dim DistinctTypeOrdered As IEnumerable(Of Object) = (From a In DistinctTypeOrdered_
                                                             Select a.Students("Class")).Distinct

        ' Duty 8 replaces the class list with rooms from the timetable and from tblExtraRooms_.
        ' Union also removes repeats across the two sources, and this list is not sorted.
        If CurSpecDuty = 8 Then
            'Add All Valid Rooms
            Dim DistinctRoom As IEnumerable(Of Object) = (From TimeTable In TimeTable_
                                                          Where (TimeTable("Room").ToString.Length > 0) And Not DistinctType.Contains(TimeTable("Room"))
                                                          Select TimeTable("Room")).Distinct
            Dim DistinctExtraRooms As IEnumerable(Of Object) = (From ExtraRooms In tblExtraRooms_
                                                                Where (ExtraRooms("RoomCode").ToString.Length > 0) And Not DistinctType.Contains(ExtraRooms("RoomCode"))
                                                                Select ExtraRooms("RoomCode")).Distinct
            DistinctTypeOrdered = DistinctRoom.Union(DistinctExtraRooms)
        End If

        ' Duty 16 replaces the list with two fixed values, which are never filtered by other
        ' teachers' choices.
        If CurSpecDuty = 16 Then
            Dim SexTable As DataTable = New DataTable()
            SexTable.Columns.Add("Φύλο", Type.GetType("System.String"))
            Dim SexRow As DataRow = SexTable.NewRow()
            SexRow("Φύλο") = "Άνδρας"
            SexTable.Rows.Add(SexRow)
            SexRow = SexTable.NewRow()
            SexRow("Φύλο") = "Γυναίκα"
            SexTable.Rows.Add(SexRow)
            DistinctTypeOrdered = (From sql_Sex In SexTable
                                   Select sql_Sex("Φύλο")).Distinct
        End If

        Dim dt As DataTable = New DataTable()
        dt.Columns.Add("Τμήμα", Type.GetType("System.String"))
        dt.Columns.Add("Κωδικός", Type.GetType("System.Int32"))

        ' Key 0 is the placeholder whose text depends on the duty. The others are 1, 2, 3 in list
        ' order; for example, classes A1, A2 and B1 become keys 1, 2 and 3.
        Dim ValueList As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)()
        Dim key As Integer = 0
        Select Case CurSpecDuty
            Case 8
                ValueList.Add(key, "<Αίθουσα>")
            Case 16
                ValueList.Add(key, "<Φύλο>")
            Case Else
                ValueList.Add(key, "<Τμήμα>")
        End Select

        For Each t As String In DistinctTypeOrdered
            key += 1
            ValueList.Add(key, t)
        Next

        For Each li In ValueList
            Dim row As DataRow = dt.NewRow()
            row("Τμήμα") = li.Value
            row("Κωδικός") = li.Key
            dt.Rows.Add(row)
        Next

        Dim CurValue As String = CStr(CurrentCombo.SelectedValue)
        Dim CurrComboName As String = CurrentCombo.Name
        Dim CurrComboFirst As Integer = CInt(Mid(CurrComboName,
                                                 CurrComboName.IndexOf("_") + Len("_") + 1,
                                                 CurrComboName.IndexOf("__") - (CurrComboName.IndexOf("_") + 1)))
        Dim CurrComboSecond As Integer = CInt(Mid(CurrComboName,
                                             CurrComboName.IndexOf("__") + Len("__") + 1))

        ' Removes values picked in this row's other right combos, starting at position 2 to skip
        ' the duty combo. Because every right combo in a row is built from the same list, key 2
        ' means the same class in each. If __2 holds key 2, it is removed from __3.
        For i As Integer = 2 To 255
            If i = CurrComboSecond Then Continue For 'Don't examine the i = CurrComboSecond Combo
            If Controls.Find(CtrlNamePrefix & CurrComboFirst & "__" & i, True).Count > 0 Then
                Dim Val As Integer = CType(DirectCast(Controls(CtrlNamePrefix & CurrComboFirst & "__" & i), ComboBox).SelectedValue, Integer)
                If Val <> 0 Then
                    Dim s As String = "Κωδικός=" & Val & ""
                    Dim FoundRows As DataRow() = dt.Select(s)

                    For Each found In FoundRows
                        dt.Rows.Remove(found)
                    Next
                End If
            End If
        Next

        ' Same detach, rebind, restore and reattach order as in AddValuesToDownCombo; a restored
        ' key that was removed from the list does not match any item.
        RemoveHandler CurrentCombo.SelectedIndexChanged, AddressOf Cb1_SelectedIndexChanged
        CurrentCombo.DataSource = dt
        CurrentCombo.DisplayMember = "Τμήμα"
        CurrentCombo.ValueMember = "Κωδικός"
        If IsNothing(CurValue) = True Then
            CurrentCombo.SelectedValue = 0
        Else
            CurrentCombo.SelectedValue = CInt(CurValue)
        End If
        AddHandler CurrentCombo.SelectedIndexChanged, AddressOf Cb1_SelectedIndexChanged
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs for every combo change, both from the user and from Load. It parses the sender's row
    ''' (ComboGroup) and position (ComboItem) and removes or adds right combos in that row. It then
    ''' adds, moves or removes whole rows and finally refills every combo so that the filtered lists
    ''' match the new choices.
    ''' </summary>
    Private Sub Cb1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Me.Cursor = Cursors.WaitCursor

        ' The setting is read from the first Settings row on each call; a NULL value counts as
        ' False.
        AllowMoreThanOneClassPerYT = False
        Dim myselectstring As String
        myselectstring = "SELECT AllowMoreThanOneClassPerYT FROM Settings"
        Dim dsMyData As DataTable
        dsMyData = RunSqlAccessR(myselectstring, -10, 0)
        AllowMoreThanOneClassPerYT = False
        If IsDBNull(dsMyData.Rows(0)("AllowMoreThanOneClassPerYT")) = False Then
            If CBool(dsMyData.Rows(0)("AllowMoreThanOneClassPerYT")) Then
                AllowMoreThanOneClassPerYT = True
            End If
        End If


        ' Reselecting the same duty, as recorded by Cb1_Click when the list was opened, does
        ' nothing, so the chosen classes are not wiped. PreviousSelectedIndex is kept together
        ' with the combo it was recorded from.
        If sender Is PreviousSelectedCombo AndAlso sender.selectedindex = PreviousSelectedIndex And Mid(sender.Name, sender.Name.IndexOf("__") + Len("__") + 1) = 1 Then Me.Cursor = Cursors.Default : Exit Sub
        ' Same parsing as elsewhere: for cbDuty_3__2, ComboGroup is 3 and ComboItem is 2.
        Dim CB As ComboBox = CType(sender, ComboBox)
        Dim ComboGroup As Integer = CInt(Mid(CB.Name, CB.Name.IndexOf("_") + Len("_") + 1,
                                  CB.Name.IndexOf("__") - (CB.Name.IndexOf("_") + 1)))
        Dim ComboItem As Integer = CInt(Mid(CB.Name, CB.Name.IndexOf("__") + Len("__") + 1))

        ' MaxComboNum and MinComboNum span the row numbers in use; MaxLabelNum is the highest
        ' number among the lblDutyTitle_ labels. Row numbers can have gaps after removals, while
        ' labels are removed from the top number down.
        Dim MaxComboNum As Integer = 0
        Dim MinComboNum As Integer = 255
        Dim MaxLabelNum As Integer = 0
        For Each ctrlA As Control In Controls
            If TypeOf ctrlA Is ComboBox Then
                Dim ComboName As String = DirectCast(ctrlA, ComboBox).Name
                Dim CtrlNum As Integer = CInt(Mid(ComboName,
                                          ComboName.IndexOf("_") + Len("_") + 1,
                                          ComboName.IndexOf("__") - (ComboName.IndexOf("_") + 1)))
                If CtrlNum > MaxComboNum Then MaxComboNum = CtrlNum
                If CtrlNum < MinComboNum Then MinComboNum = CtrlNum
            End If

            If TypeOf ctrlA Is Label Then
                Dim LabelName As String = DirectCast(ctrlA, Label).Name
                If InStr(LabelName, LabelNamePrefix) > 0 Then
                    Dim CtrlNum As Integer = CInt(Mid(LabelName, LabelName.IndexOf("_") + Len("_") + 1))
                    If CtrlNum > MaxLabelNum Then MaxLabelNum = CtrlNum
                End If
            End If
        Next

        ' Highest and lowest position present in the sender's row. The duty combo sits at position
        ' 1, so MinComboItem is 1 while the row exists.
        Dim MaxComboItem As Integer = 0
        Dim MinComboItem As Integer = 255
        For Each ctrlA As Control In Controls
            If TypeOf ctrlA Is ComboBox Then
                Dim ComboName As String = DirectCast(ctrlA, ComboBox).Name
                Dim CtrlNum As Integer = CInt(Mid(ComboName,
                                          ComboName.IndexOf("_") + Len("_") + 1,
                                          ComboName.IndexOf("__") - (ComboName.IndexOf("_") + 1)))
                If CtrlNum = ComboGroup Then
                    Dim CtrlNumItem As Integer = CInt(Mid(ComboName, ComboName.IndexOf("__") + Len("__") + 1))
                    If CtrlNumItem > MaxComboItem Then MaxComboItem = CtrlNumItem
                    If CtrlNumItem < MinComboItem Then MinComboItem = CtrlNumItem
                End If
            End If
        Next

        'Delete Next Controls
        For Each ctrlB As Control In Controls
            ' When the sender is its row's duty combo, every right combo of the row is removed, so
            ' a new duty starts with no classes.
            If TypeOf ctrlB Is ComboBox Then
                Dim ComboName As String = DirectCast(ctrlB, ComboBox).Name
                If ComboName = CtrlNamePrefix & ComboGroup & "__" & MinComboItem Then
                    If ComboName = CB.Name Then
                        For OI As Integer = 2 To MaxComboItem
                            If Controls.Find(CtrlNamePrefix & ComboGroup & "__" & OI, True).Count > 0 Then
                                For Each ctrlC As Control In Controls
                                    If TypeOf ctrlC Is ComboBox Then
                                        Dim ComboName_ As String = DirectCast(ctrlC, ComboBox).Name
                                        If ComboName_ = CtrlNamePrefix & ComboGroup & "__" & OI Then
                                            Controls.Remove(CType(ctrlC, ComboBox))
                                            ctrlC.Dispose()
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
            End If
        Next

        ' True when the sender has a later combo in its row. It is False for the last right combo,
        ' and for a duty combo whose right combos were just removed.
        Dim NewComboExists As Boolean = False
        For i As Integer = (ComboItem + 1) To MaxComboItem
            If Controls.Find(CtrlNamePrefix & ComboGroup & "__" & i, True).Count > 0 Then NewComboExists = True
        Next
        If NewComboExists = False Then
            If DirectCast(sender, ComboBox).SelectedValue <> 0 Then
                ' A new right combo is added after the sender when the selection is not the
                ' placeholder, unless the row's duty forbids it.
                Dim AddNewCB As Boolean = True
                For Each ctrlB As Control In Controls
                    If TypeOf ctrlB Is ComboBox Then
                        Dim ComboName_ As String = DirectCast(ctrlB, ComboBox).Name
                        If ComboName_ = CtrlNamePrefix & ComboGroup & "__" & MinComboItem Then
                            ' These duty types never get a right combo.
                            Select Case CType(DirectCast(ctrlB, ComboBox).SelectedValue, Integer)
                                Case 4, 6, 1, 7, 9, 10, 11, 12, 13, 14, 15, 17, 19
                                    AddNewCB = False
                            End Select

                            ' Type 2 allows one class; once that class is chosen, no further combo
                            ' is added unless the setting allows more than one class.
                            If DirectCast(ctrlB, ComboBox).SelectedValue = 2 Then
                                If ComboName_ <> CB.Name Then
                                    If AllowMoreThanOneClassPerYT = False Then
                                        AddNewCB = False
                                    End If
                                End If
                            End If

                            ' Type 16 allows exactly one sex value.
                            If DirectCast(ctrlB, ComboBox).SelectedValue = 16 Then
                                If ComboName_ <> CB.Name Then
                                    AddNewCB = False
                                End If
                            End If

                        End If
                    End If
                Next
                If AddNewCB Then
                    ' The new combo goes on the sender's line, one gap to its right, and takes the
                    ' next position number.
                    Y = CB.Top
                    X = CB.Left + CB.Width + Spac

                    Dim NewCB1 As New ComboBox
                    With NewCB1
                        .Name = CtrlNamePrefix & ComboGroup & "__" & ComboItem + 1
                        .Location = New Point(X, Y)
                        .Size = New Size(260, 25)
                        .AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        .AutoCompleteSource = AutoCompleteSource.ListItems
                        .DropDownStyle = ComboBoxStyle.DropDownList
                    End With
                    AddHandler NewCB1.SelectedIndexChanged, AddressOf Cb1_SelectedIndexChanged
                    Controls.Add(NewCB1)
                    ' Its list is built before the final refresh loop rebuilds it again.
                    AddValuesToRightCombo(NewCB1)
                End If
            End If
        Else
            ' Choosing the placeholder in a combo that has later combos removes that combo, or for
            ' a duty combo removes all right combos.
            If DirectCast(sender, ComboBox).SelectedValue = 0 Then
                Dim LastComboCount As Integer = CInt(Mid(CB.Name, CB.Name.IndexOf("__") + Len("__") + 1))
                ' Clearing a class that has combos after it removes that combo,
                ' and every later combo takes the Left of the nearest existing combo before it. Positions are never
                ' renumbered, so gaps remain, which is why later code checks existence with
                ' Controls.Find instead of assuming 2..n.
                If LastComboCount <> MinComboItem Then
                    ' Works from the highest position down so each combo takes its predecessor's
                    ' Left before that predecessor moves. For example, with __2, __3 and __4 at
                    ' Left 420, 700 and 980, clearing __2 moves __4 to 700 and __3 to 420, and
                    ' then __2 is removed.
                    For NewVal As Integer = MaxComboItem To (LastComboCount + 1) Step -1
                        If Controls.Find(CtrlNamePrefix & ComboGroup & "__" & NewVal, True).Count > 0 Then
                            For OldVal As Integer = (NewVal - 1) To LastComboCount Step -1
                                If Controls.Find(CtrlNamePrefix & ComboGroup & "__" & OldVal, True).Count > 0 Then
                                    DirectCast(Controls.Find(CtrlNamePrefix & ComboGroup & "__" & NewVal, True)(0), ComboBox).Left = DirectCast(Controls.Find(CtrlNamePrefix & ComboGroup & "__" & OldVal, True)(0), ComboBox).Left
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                    Controls.Remove(CType(sender, ComboBox))
                Else
                    ' A duty combo reset to the placeholder loses every right combo of its row.
                    For OI As Integer = 2 To MaxComboItem
                        If Controls.Find(CtrlNamePrefix & ComboGroup & "__" & OI, True).Count > 0 Then
                            For Each ctrlC As Control In Controls
                                If TypeOf ctrlC Is ComboBox Then
                                    Dim ComboName_ As String = DirectCast(ctrlC, ComboBox).Name
                                    If ComboName_ = CtrlNamePrefix & ComboGroup & "__" & OI Then
                                        Controls.Remove(CType(ctrlC, ComboBox))
                                        ctrlC.Dispose()
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
            End If
        End If

        ' Row-level work happens only when the sender is a duty combo.
        If ComboItem = MinComboItem Then
            Dim NewLabel As Boolean = False
            For ii As Integer = (ComboGroup + 1) To MaxComboNum
                If Controls.Find(CtrlNamePrefix & ii & "__" & 1, True).Count > 0 Then NewLabel = True
            Next

            ' A duty chosen in the last row adds a fresh empty row under it, so there is always
            ' one empty trailing row.
            If NewLabel = False Then
                If DirectCast(sender, ComboBox).SelectedValue <> 0 Then
                    'Add Next Duty Label and combobox
                    X = DirectCast(Controls.Find(LabelNamePrefix & 1, True)(0), Label).Left
                    Y = CInt(CB.Top + CB.Height + Spac)

                    Dim LT1 As New Label
                    With LT1
                        ' Labels are numbered by count, while the new combo takes ComboGroup + 1,
                        ' so row and label numbers can differ after rows are removed.
                        .Name = LabelNamePrefix & MaxLabelNum + 1
                        .Text = LabelText & CInt(MaxLabelNum + 1) & ":"
                        .Location = New Point(X, Y)
                        .Size = New Size(90, 25)
                    End With
                    X += (LT1.Width + Spac)
                    Controls.Add(LT1)

                    X = CB.Left
                    Dim NewCB1 As New ComboBox
                    With NewCB1
                        .Name = CtrlNamePrefix & ComboGroup + 1 & "__" & 1
                        .Location = New Point(X, Y)
                        .Size = New Size(260, 25)
                        .AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        .AutoCompleteSource = AutoCompleteSource.ListItems
                        .DropDownStyle = ComboBoxStyle.DropDownList
                    End With
                    AddHandler NewCB1.SelectedIndexChanged, AddressOf Cb1_SelectedIndexChanged
                    AddHandler NewCB1.Click, AddressOf Cb1_Click

                    Controls.Add(NewCB1)
                    AddValuesToDownCombo(NewCB1)
                End If
            Else
                ' A duty combo reset to the placeholder while later rows exist removes its row.
                ' Each later row, with its right combos, moves up to the Top of the nearest
                ' existing row above it, again working from the highest row down.
                If DirectCast(sender, ComboBox).SelectedValue = 0 Then
                    Dim MinComboNum_ As Integer = CInt(Mid(CB.Name, CB.Name.IndexOf("_") + Len("_") + 1,
                                                           CB.Name.IndexOf("__") - (CB.Name.IndexOf("_") + 1)))
                    ' Removing a row moves every later row, with its right combos, up to the Top
                    ' of the nearest existing row above it.
                    For NewVal As Integer = MaxComboNum To (MinComboNum_ + 1) Step -1
                        If Controls.Find(CtrlNamePrefix & NewVal & "__" & 1, True).Count > 0 Then
                            For OldVal As Integer = (NewVal - 1) To MinComboNum_ Step -1
                                If Controls.Find(CtrlNamePrefix & OldVal & "__" & 1, True).Count > 0 Then
                                    DirectCast(Controls.Find(CtrlNamePrefix & NewVal & "__" & 1, True)(0), ComboBox).Top = DirectCast(Controls.Find(CtrlNamePrefix & OldVal & "__" & 1, True)(0), ComboBox).Top
                                    For i As Integer = (MinComboItem + 1) To 255
                                        If Controls.Find(CtrlNamePrefix & NewVal & "__" & i, True).Count > 0 Then
                                            DirectCast(Controls.Find(CtrlNamePrefix & NewVal & "__" & i, True)(0), ComboBox).Top = DirectCast(Controls.Find(CtrlNamePrefix & NewVal & "__" & MinComboItem, True)(0), ComboBox).Top
                                        End If
                                    Next
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                    ' Labels stay where they are. Dropping the highest-numbered label leaves
                    ' labels 1 to n-1 next to the rows that moved up.
                    Controls.Remove(CType(sender, ComboBox))
                    For Each ctrlE As Control In Controls
                        If TypeOf ctrlE Is Label Then
                            Dim LabelName As String = DirectCast(ctrlE, Label).Name
                            If LabelName = LabelNamePrefix & MaxLabelNum Then
                                Controls.Remove(ctrlE)
                            End If
                        End If
                    Next
                End If
            End If
        End If

        ' Rebuilds every combo's list so that values taken or freed by this change are hidden or
        ' offered again. Position 1 combos get duty lists and all others get class, room or sex
        ' lists.
        For Each CtrlCB As Control In Controls
            If TypeOf CtrlCB Is ComboBox Then
                If DirectCast(CtrlCB, ComboBox).Name.Contains(CtrlNamePrefix) Then
                    Dim CtrlNum_ As Integer = CInt(Mid(CtrlCB.Name, CtrlCB.Name.IndexOf("__") + Len("__") + 1))
                    If CtrlNum_ = MinComboItem Then
                        AddValuesToDownCombo(DirectCast(CtrlCB, ComboBox))
                    Else
                        AddValuesToRightCombo(DirectCast(CtrlCB, ComboBox))
                    End If
                End If
            End If
        Next

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Hooked only to duty combos; lets a reselection of the already chosen duty skip the handler's
    ''' rebuild.
    ''' </summary>
    Private Sub Cb1_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Records the combo and its index when the list is opened, for the reselect check.
        PreviousSelectedIndex = sender.selectedindex
        PreviousSelectedCombo = sender
    End Sub

    ''' <summary>
    ''' Saves by replacing rows: it keeps a snapshot of the teacher's approved rows, deletes all the
    ''' teacher's rows and inserts one row per chosen class. A duty with no classes gets one row
    ''' with an empty dtClass.
    ''' </summary>
    Private Sub CmdSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSave.Click
        Me.Cursor = Cursors.WaitCursor

        Dim RunSqlCommand As String = ""
        Dim TeacherEscaped As String = Replace(TeacherToAddDuties, "'", "''")

        'Used to insert previous apprported duties
        RunSqlCommand = "SELECT * FROM tblExtraDuties" _
                    & " WHERE dtApproved=1 AND dtTeacherName='" & TeacherEscaped & "';"
        Dim RunSqlAccess_tbl As DataTable
        ' The snapshot is read before the delete, because it is the only way to carry approval
        ' over to the reinserted rows.
        RunSqlAccess_tbl = RunSqlAccessR(RunSqlCommand, -10, 0)

        'Delete all Duties
        RunSqlCommand = "DELETE FROM tblExtraDuties WHERE dtTeacherName='" & TeacherEscaped & "';"
        RunSqlAccessR(RunSqlCommand, -10, 0)

        'Add new Duties
        For Each ctrl As Control In Controls
            If TypeOf ctrl Is ComboBox Then
                Dim ComboName As String = DirectCast(ctrl, ComboBox).Name
                Dim CtrlNumF As Integer = CInt(Mid(ComboName,
                                                  ComboName.IndexOf("_") + Len("_") + 1,
                                                  ComboName.IndexOf("__") - (ComboName.IndexOf("_") + 1)))
                Dim CtrlNumL As Integer = CInt(Mid(ComboName, ComboName.IndexOf("__") + Len("__") + 1))
                ' Only rows whose duty combo holds a real duty are saved; the empty trailing row
                ' has value 0.
                If CtrlNumL = 1 And DirectCast(ctrl, ComboBox).SelectedValue <> 0 Then
                    Dim TeacherHasClass As Boolean = False

                    For Each ctrlNS As Control In Controls
                        If TypeOf ctrlNS Is ComboBox Then
                            Dim ComboNameNextSpecDutyStriped As String = DirectCast(ctrlNS, ComboBox).Name
                            Dim CtrlNumNextF As Integer =
                                CInt(Mid(ComboNameNextSpecDutyStriped,
                                         ComboNameNextSpecDutyStriped.IndexOf("_") + Len("_") + 1,
                                         ComboNameNextSpecDutyStriped.IndexOf("__") - (ComboNameNextSpecDutyStriped.IndexOf("_") + 1)))
                            Dim CtrlNumNextL As Integer =
                                CInt(Mid(ComboNameNextSpecDutyStriped,
                                         ComboNameNextSpecDutyStriped.IndexOf("__") + Len("__") + 1))

                            ' Scans the same row's right combos. The class is saved as the combo's
                            ' Text, since its key is only a list position.
                            If CtrlNumNextF = CtrlNumF And Not CtrlNumNextL = 1 Then
                                If DirectCast(ctrlNS, ComboBox).SelectedValue <> 0 Then

                                    Dim ClassEscaped As String = Replace(DirectCast(ctrlNS, ComboBox).Text, "'", "''")
                                    Dim TextSelect As String
                                    TextSelect = "dtTeacherName='" & TeacherEscaped _
                                                & "' And dtType=" & DirectCast(ctrl, ComboBox).SelectedValue _
                                                & " And dtClass='" & ClassEscaped _
                                                & "' And dtApproved=1"
                                    ' A class stays approved only if the same teacher, type and
                                    ' class was approved before. For example, a new class under an
                                    ' approved type is saved with dtApproved 0.
                                    Dim FoundRows_ As DataRow() = RunSqlAccess_tbl.Select(TextSelect)
                                    Dim ApproveValue As Integer = 0
                                    If FoundRows_.Count > 0 Then ApproveValue = 1

                                    RunSqlCommand = "INSERT INTO tblExtraDuties ( dtTeacherName, dtType, dtClass, dtApproved)" _
                                                    & " SELECT '" & TeacherEscaped & "', " & DirectCast(ctrl, ComboBox).SelectedValue _
                                                    & ", '" & ClassEscaped & "', " & ApproveValue & ";"
                                    RunSqlAccessR(RunSqlCommand, -10, 0)
                                    TeacherHasClass = True
                                End If
                            End If
                        End If
                    Next

                    ' A duty without classes counts as approved if any earlier row of that type
                    ' was approved.
                    If TeacherHasClass = False Then
                        Dim TextSelect As String
                        TextSelect = "dtTeacherName='" & TeacherEscaped & "' And dtType=" & DirectCast(ctrl, ComboBox).SelectedValue _
                                                    & " And dtApproved=1"
                        Dim FoundRows_ As DataRow() = RunSqlAccess_tbl.Select(TextSelect)
                        Dim ApproveValue As Integer = 0
                        If FoundRows_.Count > 0 Then ApproveValue = 1

                        RunSqlCommand = "INSERT INTO tblExtraDuties ( dtTeacherName, dtType, dtApproved, dtClass)" _
                                    & " SELECT '" & TeacherEscaped & "', " & DirectCast(ctrl, ComboBox).SelectedValue _
                                    & ", " & ApproveValue & ", " & "''" & ";"
                        RunSqlAccessR(RunSqlCommand, -10, 0)
                    End If
                End If
            End If
        Next

        MsgBox("Οι αλλαγές έχουν αποθηκευτεί με επιτυχία.", MsgBoxStyle.Information, "Αποθήκευση")
        ' Cleared before Close so that FormClosing does not ask about the changes just saved.
        is_Dirty = False
        Me.Close()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Keeps both buttons at Left 12 after a horizontal scroll.
    ''' </summary>
    Private Sub frmAddSpecialDuties_Scroll(sender As Object, e As ScrollEventArgs) Handles Me.Scroll
        If e.ScrollOrientation = ScrollOrientation.HorizontalScroll Then
            cmdCancel.Left = 12
            cmdSave.Left = 12
        End If
    End Sub

    ''' <summary>
    ''' Puts both buttons back at Left 12 whenever the form is resized.
    ''' </summary>
    Private Sub frmAddSpecialDuties_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        cmdCancel.Left = 12
        cmdSave.Left = 12
    End Sub


End Class
