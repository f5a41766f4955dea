''' <summary>
''' A form for recording which periods of each weekday a teacher is available for visits, stored as
''' rows of the Teachers_Visits table. Load gives each of the five day grids one row, fills
''' dgvTeachers, and only then wires change tracking. Picking a teacher offers to save pending edits
''' and then redraws the ticks for the current teacher. Saving rewrites that teacher's rows cell by
''' cell. The shared is_Dirty flag and the trailing "*" on the title are set by any edit and cleared
''' after every load or save.
''' </summary>
Public Class FrmTeacherVisitHours

    ''' <summary>
    ''' Maps grid names to the day names stored in vDayName, and also decides which grids count as
    ''' day grids: a DataGridView whose name is not a key, such as dgvTeachers, is skipped by load,
    ''' reset and save.
    ''' </summary>
    Dim MapFields_Days = New Dictionary(Of String, String) From
        {
            {"dgvMonday", "Δευτέρα"},
            {"dgvTuesday", "Τρίτη"},
            {"dgvWednesday", "Τετάρτη"},
            {"dgvThursday", "Πέμπτη"},
            {"dgvFriday", "Παρασκευή"}
        }

    ''' <summary>
    ''' The reverse of MapFields_Days, used when loading to find a grid from a stored day name; both
    ''' maps must be edited together.
    ''' </summary>
    Dim MapFields_dgvs = New Dictionary(Of String, String) From
        {
            {"Δευτέρα", "dgvMonday"},
            {"Τρίτη", "dgvTuesday"},
            {"Τετάρτη", "dgvWednesday"},
            {"Πέμπτη", "dgvThursday"},
            {"Παρασκευή", "dgvFriday"}
        }

    Dim is_Dirty As Boolean = False
    ''' <summary>
    ''' Attached as a handler by AddDirtyEvent; the last-character check means repeated edits add
    ''' only one "*".
    ''' </summary>
    Private Sub SetIsDirty(sender As Object, e As EventArgs)
        is_Dirty = True
        Dim title As String = Text
        If Not Microsoft.VisualBasic.Right(title, 1) = "*" Then
            Text = Text & "*"
        End If
    End Sub
    ''' <summary>
    ''' Called at the end of every load and save, so the title and flag again match the stored data.
    ''' </summary>
    Private Sub ClearSetIsDirty()
        is_Dirty = False
        Dim title As String = Text
        If Microsoft.VisualBasic.Right(title, 1) = "*" Then
            Text = Microsoft.VisualBasic.Left(title, title.Length - 1)
        End If
    End Sub
    ''' <summary>
    ''' Recurses into every container, so controls inside panels or group boxes are tracked too;
    ''' dgvTeachers is a DataGridView as well and gets the same handlers.
    ''' </summary>
    Private Sub AddDirtyEvent(ctrl As Control)
        For Each c As Control In ctrl.Controls
            If TypeOf (c) Is TextBox Then
                Dim tb As TextBox = CType(c, TextBox)
                AddHandler tb.TextChanged, AddressOf SetIsDirty
            End If
            If TypeOf (c) Is ComboBox Then
                Dim cb As ComboBox = CType(c, ComboBox)
                AddHandler cb.SelectedIndexChanged, AddressOf SetIsDirty
            End If
            If TypeOf (c) Is DataGridView Then
                Dim dgv As DataGridView = CType(c, DataGridView)
                AddHandler dgv.CellValueChanged, AddressOf SetIsDirty
                AddHandler dgv.UserDeletedRow, AddressOf SetIsDirty
            End If
            If TypeOf (c) Is RadioButton Then
                Dim rb As RadioButton = CType(c, RadioButton)
                AddHandler rb.CheckedChanged, AddressOf SetIsDirty
            End If
            If TypeOf (c) Is CheckBox Then
                Dim chb As CheckBox = CType(c, CheckBox)
                AddHandler chb.CheckedChanged, AddressOf SetIsDirty
            End If
            If TypeOf (c) Is DateTimePicker Then
                Dim dtp As DateTimePicker = CType(c, DateTimePicker)
                AddHandler dtp.ValueChanged, AddressOf SetIsDirty
            End If

            If c.Controls.Count > 0 Then
                AddDirtyEvent(c)
            End If
        Next

    End Sub

    ''' <summary>
    ''' AddDirtyEvent runs last, so filling the grids before it does not mark the form as changed.
    ''' </summary>
    Private Sub FrmTeacherVisitHours_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        For Each con As Control In Me.Controls
            If TypeOf (con) Is DataGridView Then
                Dim dgv As DataGridView = CType(con, DataGridView)
                If MapFields_Days.ContainsKey(dgv.Name) Then
                    ' Exactly one row per day grid; each column stands for one period, read from
                    ' its name.
                    dgv.Rows.Add()
                End If
            End If
        Next

        LoadTeachers()

        AddDirtyEvent(Me)
    End Sub
    Private Sub LoadTeachers()
        Dim sql As String = "SELECT FullName AS [Καθηγητής] FROM Teachers ORDER BY FullName"
        ' The alias [Καθηγητής] is the column name every other method reads through
        ' Cells("Καθηγητής").
        Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)

        dgvTeachers.DataSource = dt
        dgvTeachers.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
    End Sub
    ''' <summary>
    ''' Answering No discards the edits, because the reload overwrites every cell and clears the
    ''' flag.
    ''' </summary>
    Private Sub DgvTeachers_SelectionChanged(sender As Object, e As EventArgs) Handles dgvTeachers.SelectionChanged
        If is_Dirty Then
            If MsgBox("Υπάρχουν αλλαγές που δεν είναι αποθηκευμένες. Θέλετε να τις αποθηκεύσετε;", vbYesNo, "Αποθήκευση") = vbYes Then
                SaveChanges()
            End If
        End If


        LoadTeacherVisitHours()

    End Sub
    Private Sub LoadTeacherVisitHours()

        For Each con As Control In Me.Controls
            If TypeOf (con) Is DataGridView Then
                Dim dgv As DataGridView = CType(con, DataGridView)
                If MapFields_Days.ContainsKey(dgv.Name) Then

                    dgv.ClearSelection()

                    'mark all as Unselected
                    For Each dgr As DataGridViewRow In dgv.Rows
                        For Each dgc As DataGridViewCell In dgr.Cells
                            ' Clears ticks left from the previous teacher. These writes raise
                            ' CellValueChanged and set the flag, which is why the method ends with
                            ' ClearSetIsDirty.
                            dgc.Value = False
                        Next
                    Next
                End If
            End If
        Next

        ' & "" turns a null name into text, and doubled quotes let names containing an apostrophe
        ' match.
        Dim sql As String = "SELECT vDayName, vPeriod FROM Teachers_Visits WHERE vTeacherName ='" & Replace(dgvTeachers.CurrentRow.Cells("Καθηγητής").Value & "", "'", "''") & "'"

        Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)

        For Each dr As DataRow In dt.Rows
            If MapFields_dgvs.ContainsKey(dr("vDayName")) Then
                For Each con As Control In Me.Controls
                    If TypeOf (con) Is DataGridView Then
                        Dim dgv As DataGridView = CType(con, DataGridView)
                        If dgv.Name = MapFields_dgvs(dr("vDayName")) Then
                            For Each dgr As DataGridViewRow In dgv.Rows
                                For Each dgc As DataGridViewCell In dgr.Cells
                                    ' The period is the last character of the column name only.
                                    ' For example, a stored row ("Τρίτη", 3) leads to dgvTuesday
                                    ' and ticks the cell whose column name ends in "3". Two-digit
                                    ' periods cannot be told apart.
                                    Dim PeriodNo = CInt(Microsoft.VisualBasic.Right(dgc.OwningColumn.Name, 1))
                                    If dr("vPeriod") = PeriodNo Then
                                        dgc.Value = True
                                    End If
                                Next
                            Next
                        End If
                    End If
                Next

            End If
        Next

        'Marks that data are loaded and saved
        ClearSetIsDirty()

    End Sub

    Private Sub CmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        SaveChanges()
    End Sub
    ''' <summary>
    ''' Rewrites the rows of the teacher in dgvTeachers.CurrentRow. After it runs, each ticked cell
    ''' has one stored row and no unticked cell has any.
    ''' </summary>
    Private Sub SaveChanges()
        For Each con As Control In Me.Controls
            If TypeOf (con) Is DataGridView Then
                Dim dgv As DataGridView = CType(con, DataGridView)
                If MapFields_Days.ContainsKey(dgv.Name) Then
                    Dim DayName As String = MapFields_Days(dgv.Name)

                    For Each dgr As DataGridViewRow In dgv.Rows
                        For Each dgc As DataGridViewCell In dgr.Cells
                            Dim PeriodNo = CInt(Microsoft.VisualBasic.Right(dgc.OwningColumn.Name, 1))
                            Dim sql As String
                            ' Every cell deletes its stored row on each save: 5 days × 8 periods;
                            ' a ticked cell then inserts it again.
                            sql = "DELETE FROM Teachers_Visits WHERE vTeacherName ='" & Replace(dgvTeachers.CurrentRow.Cells("Καθηγητής").Value & "", "'", "''") & "' AND vDayName ='" & DayName & "' AND vPeriod = " & PeriodNo
                            RunSqlAccessR(sql, -10, 0)
                            ' Cell values are always Boolean here, since load sets every cell to
                            ' False or True.
                            If dgc.Value Then
                                sql = "INSERT INTO Teachers_Visits (vTeacherName, vDayName, vPeriod) VALUES ('" & Replace(dgvTeachers.CurrentRow.Cells("Καθηγητής").Value & "", "'", "''") & "', '" & DayName & "', " & PeriodNo & ")"
                                RunSqlAccessR(sql, -10, 0)
                            End If
                        Next
                    Next

                End If
            End If
        Next

        'Marks that data are loaded and saved
        ClearSetIsDirty()
    End Sub
    ''' <summary>
    ''' Yes saves and closes, No closes without saving, and Cancel keeps the form open.
    ''' </summary>
    Private Sub FrmTeacherVisitHours_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If is_Dirty Then
            Dim m As MsgBoxResult = MsgBox("Υπάρχουν αλλαγές που δεν είναι αποθηκευμένες. Θέλετε να τις αποθηκεύσετε;", vbYesNoCancel, "Αποθήκευση")
            If m = vbYes Then
                SaveChanges()
            ElseIf m = vbCancel Then
                e.Cancel = True
            End If

        End If
    End Sub

    ''' <summary>
    ''' Prompts when leaving a cell in the teacher list. A save here clears the flag, so a following
    ''' SelectionChanged does not ask again.
    ''' </summary>
    Private Sub DgvTeachers_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles dgvTeachers.CellLeave
        If is_Dirty Then
            If MsgBox("Υπάρχουν αλλαγές που δεν είναι αποθηκευμένες. Θέλετε να τις αποθηκεύσετε;", vbYesNo, "Αποθήκευση") = vbYes Then
                SaveChanges()
            End If
        End If
    End Sub
End Class
