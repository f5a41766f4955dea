' Handles the absence form's eight per-period grids and text boxes, where the last digit of each
' control's name (DataGridView3, TextBox3) is the period number. Deletes and edits are written to
' the database through MyModule and then repeated on the cached tables in mdCopyTablesToPublicVar,
' so the cache follows the database without a full reload. Changing the date reloads through
' LoadAll and then uses Settings.Days2Lock and the earlier days that have absences to decide
' whether LockAbsence opens or closes the grids. Leaving a period's text box replaces that
' period's TaughtMaterial record.
Partial Public Class FrmAbsence
    Inherits System.Windows.Forms.Form

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick, DataGridView2.CellContentClick, DataGridView3.CellContentClick, DataGridView4.CellContentClick, DataGridView5.CellContentClick, DataGridView6.CellContentClick, DataGridView7.CellContentClick, DataGridView8.CellContentClick

        ' Columns are looked up by name, so every grid must have AbsenceID and Επεξεργασία columns
        ' or this throws before any check.
        Dim IDColIndex = sender.Columns.Item("AbsenceID").Index
        Dim DelColIndex = sender.Columns.Item("Επεξεργασία").Index
        Dim tSql As String
        Dim rows As System.Data.DataRow()
        ' A click in the Επεξεργασία column deletes the row's absence; clicks in any other column
        ' do nothing here.
        If e.ColumnIndex = DelColIndex Then 'YES, YES...Delete! delete absence!
            If Not IsNothing(sender.currentrow) Then
                Me.Cursor = Cursors.WaitCursor
                Dim StudentID As Integer = sender.CurrentRow.Cells("StudentID").Value
                Dim AbDate As String = Me.DateTimePicker1.Value.ToString("yyyy/MM/dd")
                ' The period is the last character of the grid's name, so DataGridView5 gives "5";
                ' this only works for single-digit periods.
                Dim Per As String = Strings.Right(sender.Name, 1)
                Dim Teacher As String = Replace(MyModule.TeacherName, "'", "''")

                Dim xid As String
                ' A row with no AbsenceID yet is treated as ID 0 and is matched by date, period
                ' and student instead.
                If Not IsDBNull(sender.CurrentRow.Cells(IDColIndex).value) Then
                    xid = sender.CurrentRow.Cells(IDColIndex).Value
                Else
                    xid = 0
                End If
                If xid = 0 Then
                    tSql = "DELETE FROM Absence WHERE AbDate='" & AbDate & "' AND Period=" & Per & " AND StudentID=" & StudentID & ";"
                Else
                    tSql = "DELETE FROM Absence WHERE (((AbsenceID)=" & xid & "));"
                End If
                ' The database row is deleted before the cache and grid are touched, and the same
                ' ID-or-key choice is reused below for the cache filter.
                MyModule.RunSqlAccessR(tSql, -10, 0)
                Dim rowFilter As String
                If xid <> 0 Then
                    rowFilter = "AbsenceID = " & xid & ""
                Else
                    rowFilter = "AbDate='" & AbDate & "' AND Period=" & Per & " AND StudentID=" & StudentID & ""
                End If

                Dim r As System.Data.DataRow()
                r = mdCopyTablesToPublicVar.Absence_.Select(rowFilter)
                For Each rw As DataRow In r
                    mdCopyTablesToPublicVar.Absence_.Rows.Remove(rw)
                Next

                ' The grid row goes last, after CurrentRow's values have been read.
                sender.Rows.Remove(sender.CurrentRow)

                ' If the teacher has no absences left in this date and period, the lesson's
                ' Subject and TmSynd are blanked in both the cached TaughtMaterial row and the
                ' table.
                rows = mdCopyTablesToPublicVar.Absence_.Select("AbDate='" & AbDate & "' AND Period=" & Per & " AND Teacher='" & Teacher & "'")
                If rows.Count = 0 Then
                    ' Only the first matching TaughtMaterial row is cleared in the cache, while
                    ' the UPDATE clears every match in the database.
                    rows = mdCopyTablesToPublicVar.TaughtMaterial_.Select("Dte = #" & AbDate & "# And Teacher = '" & Teacher & "' And Period =" & Per)
                    If rows.Count > 0 Then 'UPDATE
                        rows(0)("Subject") = ""
                        rows(0)("TmSynd") = ""
                        tSql = "UPDATE TaughtMaterial SET Subject = '', TmSynd = '' WHERE Dte = '" & AbDate & "' And Teacher = '" & Teacher & "' And Period =" & Per & ";"
                        MyModule.RunSqlAccessR(tSql, -10, 0)
                    End If
                End If

                ' Finds this student's absences from the same teacher in later periods of the same
                ' day, leaving out StudentID 1.
                tSql = "SELECT [AbsenceID], [StudentID], [AbDate], [Period], [Teacher] FROM [Absence] WHERE AbDate='" & AbDate & "' AND Period>" & Per & " AND Teacher='" & Teacher & "' AND StudentID=" & StudentID & " AND StudentID<>1"
                Dim dtNext As System.Data.DataTable = MyModule.RunSqlAccessR(tSql, -10, 0)
                If dtNext.Rows.Count > 0 Then
                    Dim message As String
                    Dim question As String
                    If (dtNext.Rows.Count = 1) Then
                        message = "Έχετε βάλει απουσία στο μαθητή/τρια και σε επόμενη περίοδο."
                        question = "Θέλετε να διαγράψετε και την απουσία της επόμενης περιόδου;"
                    Else
                        message = "Έχετε βάλει απουσίες στο μαθητή/τρια και σε επόμενες περιόδους."
                        question = "Θέλετε να διαγράψετε και τις απουσίες των επόμενων περιόδων;"
                    End If
                    ' The message is worded for one or several later periods; on Yes each one is
                    ' deleted by its AbsenceID, and its cached rows are removed by date, period,
                    ' student and teacher.
                    If MsgBox(message & vbNewLine & question, MsgBoxStyle.Information + vbYesNo, "Διαγραφή") = MsgBoxResult.Yes Then
                        For Each er As DataRow In dtNext.Rows
                            tSql = "DELETE FROM Absence WHERE (((AbsenceID)=" & er("AbsenceID") & "));"
                            MyModule.RunSqlAccessR(tSql, -10, 0)
                            rowFilter = "AbsenceID = " & er("AbsenceID") & ""
                            rowFilter = "AbDate='" & er("AbDate") & "' AND Period=" & er("Period") & " AND StudentID=" & er("StudentID") & " AND Teacher='" & Replace(er("Teacher").ToString(), "'", "''") & "'"
                            r = mdCopyTablesToPublicVar.Absence_.Select(rowFilter)
                            For Each rw As DataRow In r
                                mdCopyTablesToPublicVar.Absence_.Rows.Remove(rw)
                            Next
                        Next
                        ' The later periods' grids are not edited one by one, so the whole form is
                        ' reloaded.
                        LoadAll()
                    End If
                End If
                Me.Cursor = Cursors.Default
            End If
        End If
    End Sub

    Private Sub DateTimePicker1_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker1.ValueChanged
        Call LoadAll()
        'Αν να είναι ΚΛΕΙΔΩΜΕΝΕΣ, διαβάζουμε τιμή Days2Lock από SETTINGS, και δείτε αν έχει βγει η ΜΕΡΑ_ΕΑΩΕ, ώστε να ξεκλειδώσουν αυτόματα οι Απουσίες
        Dim tSql As String = "SELECT Days2Lock FROM Settings"
        Dim dt As System.Data.DataTable = MyModule.RunSqlAccessR(tSql, -10, 0)
        Dim Days2Lock As Integer = 0
        ' A null Days2Lock counts as 0, and then no lock decision is made and the grids keep their
        ' current state.
        If Not IsDBNull(dt.Rows(0)("Days2Lock")) Then Days2Lock = dt.Rows(0)("Days2Lock")
        If Not Days2Lock = 0 Then
            Dim SRVdate As DateTime = GetDateTimeFromSQLServer()
            ' The fixed-width yyyy/MM/dd strings compare in date order, so the loop walks the
            ' server date back one day at a time until it reaches the picked date.
            Do While Me.DateTimePicker1.Value.ToString("yyyy/MM/dd") < SRVdate.ToString("yyyy/MM/dd")
                SRVdate = SRVdate.AddDays(-1)
                ' Weekends are skipped and a weekday only uses up a lock day if some absence
                ' exists on it; for example, Days2Lock 2, picked Monday, server Wednesday: Tuesday
                ' and Monday both have absences, the count falls to 0 and the day is locked.
                If SRVdate.DayOfWeek <> DayOfWeek.Sunday And SRVdate.DayOfWeek <> DayOfWeek.Saturday Then
                    tSql = "SELECT count(*) AS AbCount FROM Absence Where AbDate='" & SRVdate.ToString("yyyy/MM/dd") & "'"
                    dt = MyModule.RunSqlAccessR(tSql, -10, 0)
                    If dt.Rows.Count > 0 Then
                        If dt.Rows(0)("AbCount") > 0 Then
                            Days2Lock = Days2Lock - 1
                            If Days2Lock < 0 Then Exit Do
                        End If
                    End If
                End If
            Loop
            ' LockAbsence(True) unlocks, so a positive remainder keeps the day editable; a picked
            ' date on or after the server date never enters the loop and stays editable.
            If Days2Lock > 0 Then
                LockAbsence(True)
            Else
                LockAbsence(False)
            End If
        End If
    End Sub

    Private Sub LockAbsence(Optional ControlsUnlock As Boolean = False)
        ' Grids and text boxes are found by name, so DataGridView1 to DataGridView8 and TextBox1
        ' to TextBox8 must all exist.
        For i = 1 To 8
            With CType(Me.Controls("DataGridView" & i), DataGridView)
                ' Handlers are always removed first and re-added only when unlocking, so repeated
                ' calls never attach them twice.
                RemoveHandler .CellClick, AddressOf DataGridView1_CellClick
                RemoveHandler .CellContentClick, AddressOf DataGridView1_CellContentClick
                RemoveHandler .CellEndEdit, AddressOf DataGridView1_CellEndEdit

                ' Locking makes every column read-only; the unlock branch then reopens only the
                ' five mark columns.
                For Each col As DataGridViewColumn In .Columns
                    col.ReadOnly = True
                Next

                CType(Me.Controls("TextBox" & i), TextBox).ReadOnly = True
                If ControlsUnlock Then
                    AddHandler .CellClick, AddressOf DataGridView1_CellClick
                    AddHandler .CellContentClick, AddressOf DataGridView1_CellContentClick
                    AddHandler .CellEndEdit, AddressOf DataGridView1_CellEndEdit

                    For Each col As DataGridViewColumn In .Columns
                        If col.Name <> "Καθυστέρηση" And col.Name <> "Άδ. Εξ." And col.Name <> "Στολή" And col.Name <> "Ενόχληση" And col.Name <> "Δραστ." Then
                            col.ReadOnly = True
                        Else
                            col.ReadOnly = False
                        End If
                    Next

                    CType(Me.Controls("TextBox" & i), TextBox).ReadOnly = False
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' Handles the eight grids; LockAbsence detaches it while the day is locked. Saves the edited mark column of the row
    ''' (delay, excuse permit, uniform, disturb, activity) into its Absence record and into the
    ''' cached Absence_. The row is found by its AbsenceID, or by date, period and student when it
    ''' has none, as in DataGridView1_CellContentClick.
    ''' </summary>
    Private Sub DataGridView1_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellEndEdit, DataGridView2.CellEndEdit, DataGridView3.CellEndEdit, DataGridView4.CellEndEdit, DataGridView5.CellEndEdit, DataGridView6.CellEndEdit, DataGridView7.CellEndEdit, DataGridView8.CellEndEdit
        ' Maps each editable grid column header to its Absence table column, for example Στολή to
        ' Uniform.
        Dim AbsenceColumns As New Dictionary(Of String, String) From {{"Καθυστέρηση", "Delay"}, {"Άδ. Εξ.", "ExcusePermit"}, {"Στολή", "Uniform"}, {"Ενόχληση", "Disturb"}, {"Δραστ.", "GoneToActivity"}}
        ' Header rows and columns outside the map, such as AbsenceID, are ignored.
        If e.RowIndex < 0 OrElse Not AbsenceColumns.ContainsKey(sender.Columns(e.ColumnIndex).Name) Then Exit Sub
        Dim Col As String = AbsenceColumns(sender.Columns(e.ColumnIndex).Name)
        Dim Row As DataGridViewRow = sender.Rows(e.RowIndex)
        Dim CellValue As Object = Row.Cells(e.ColumnIndex).Value
        ' An empty delay is stored as 0, as new absences are; the flags are stored as bits.
        Dim Value As Object
        If Col = "Delay" Then
            ' Val reads the leading number, so "12abc" is saved as 12 and an empty or null cell as
            ' 0.
            Value = CInt(Val(If(IsDBNull(CellValue) OrElse IsNothing(CellValue), "", CellValue.ToString)))
        Else
            ' A null flag cell is stored as False.
            Value = Not (IsDBNull(CellValue) OrElse IsNothing(CellValue)) AndAlso CBool(CellValue)
        End If
        ' A missing AbsenceID becomes 0, which selects the date, period and student WHERE clause.
        Dim AbsenceID As Integer = If(IsDBNull(Row.Cells("AbsenceID").Value), 0, Row.Cells("AbsenceID").Value)
        Dim StudentID As Integer = Row.Cells("StudentID").Value
        Dim Per As Integer = CInt(Strings.Right(sender.Name, 1))
        Dim AbDate As String = Me.DateTimePicker1.Value.ToString("yyyy/MM/dd")
        ' Only the column name is concatenated, and it always comes from the fixed map; the values
        ' are passed as parameters.
        Dim tSql As String = "UPDATE Absence SET [" & Col & "] = @Value WHERE " & If(AbsenceID <> 0, "AbsenceID = @AbsenceID", "AbDate = @AbDate AND Period = @Period AND StudentID = @StudentID")
        Try
            Using Conn As New System.Data.SqlClient.SqlConnection("Data Source=" & MyModule.DataSource & ";Initial Catalog=" & MyModule.InitialCatalog & ";User ID=" & MyModule.UserID & ";Password=" & MyModule.Password & ";")
                Using Cmd As New System.Data.SqlClient.SqlCommand(tSql, Conn)
                    ' All five parameters are added whichever WHERE form was built, so one command
                    ' serves both cases.
                    Cmd.Parameters.AddWithValue("@Value", Value)
                    Cmd.Parameters.AddWithValue("@AbsenceID", AbsenceID)
                    Cmd.Parameters.AddWithValue("@AbDate", Me.DateTimePicker1.Value.Date)
                    Cmd.Parameters.AddWithValue("@Period", Per)
                    Cmd.Parameters.AddWithValue("@StudentID", StudentID)
                    Conn.Open()
                    Cmd.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            ' When the write fails, the cache is left unchanged so it does not disagree with the
            ' database.
            MsgBox(Err.Description, MsgBoxStyle.Critical, "Error: " & Err.Number)
            Exit Sub
        End Try
        ' The cached Absence_ rows are updated with the same key rule as the UPDATE, with the date
        ' in its yyyy/MM/dd text form.
        For Each rw As DataRow In mdCopyTablesToPublicVar.Absence_.Select(If(AbsenceID <> 0, "AbsenceID = " & AbsenceID, "AbDate='" & AbDate & "' AND Period=" & Per & " AND StudentID=" & StudentID))
            rw(Col) = Value
        Next
    End Sub

    Private Sub FrmAbsence_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Moving focus to cmdPrint makes a focused period text box raise Leave, which saves its
        ' taught material before the form closes.
        Me.cmdPrint.Select()
    End Sub

    Private Sub FrmAbsence_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The handler is detached while the initial server date is set, so LoadAll does not run
        ' twice; the lock check does not run on load.
        RemoveHandler DateTimePicker1.ValueChanged, AddressOf DateTimePicker1_ValueChanged
        Me.DateTimePicker1.Value = GetDateTimeFromSQLServer()
        AddHandler DateTimePicker1.ValueChanged, AddressOf DateTimePicker1_ValueChanged

        Dim tSql As String = "SELECT ExcusePermit, Uniform, Disturb, GoneToActivity FROM Settings"
        Dim dt As System.Data.DataTable = MyModule.RunSqlAccessR(tSql, -10, 0)
        ' Each optional mark column is shown only if its Settings flag is non-null and true.
        If Not IsDBNull(dt.Rows(0)("ExcusePermit")) Then If dt.Rows(0)("ExcusePermit") Then ShowExcusePermit = True
        If Not IsDBNull(dt.Rows(0)("Uniform")) Then If dt.Rows(0)("Uniform") Then ShowUniform = True
        If Not IsDBNull(dt.Rows(0)("Disturb")) Then If dt.Rows(0)("Disturb") Then ShowDisturb = True
        If Not IsDBNull(dt.Rows(0)("GoneToActivity")) Then If dt.Rows(0)("GoneToActivity") Then ShowGoneToActivity = True

        DecideOrario()

        ' The eighth-period controls are visible only when NoOfPer is 8.
        Me.Label8.Visible = NoOfPer = 8
        Me.DataGridView8.Visible = NoOfPer = 8
        Me.TextBox8.Visible = NoOfPer = 8
        Me.TextBox88.Visible = NoOfPer = 8
        Me.LinkLabel88.Visible = NoOfPer = 8

        Dim screenWidth As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim screenHeight As Integer = Screen.PrimaryScreen.Bounds.Height
        ' On a small primary screen the form shrinks to three quarters in each direction and
        ' scrolls, for example 800x600 becomes 600x450.
        If screenWidth < 1000 Or screenHeight < 600 Then
            Me.AutoScroll = True
            Me.Size = New Size(screenWidth * 0.75, screenHeight * 0.75)
        End If

        For i = 1 To 8
            AddHandler Me.Controls("DataGridView" & i).MouseMove, AddressOf SetControlsPositionAndSize
            AddHandler Me.Controls("TextBox" & i).MouseMove, AddressOf SetControlsPositionAndSize
            ' The link labels are named by the period digit repeated, so period 3 uses
            ' LinkLabel33.
            AddHandler CType(Me.Controls("LinkLabel" & i & i), LinkLabel).LinkClicked, AddressOf ShowPrevTaughtMaterial_LinkClicked
            AddHandler CType(Me.Controls("LinkLabel" & i & i), LinkLabel).TextChanged, AddressOf ShowPrevTaughtMaterial_TextChanged
        Next
        ' Lays out the controls once, with grid 1 as the starting focus.
        SetControlsPositionAndSize(Me.Controls("Datagridview1"), Nothing)

        Call LoadAll()
    End Sub

    Private Sub TextBox_Click(sender As Object, e As EventArgs) Handles TextBox1.Click, TextBox2.Click, TextBox3.Click, TextBox4.Click, TextBox5.Click, TextBox6.Click, TextBox7.Click, TextBox8.Click
        ' The period digit selects the matching grid to lay out.
        Dim i As Integer = Strings.Right(sender.name, 1)
        SetControlsPositionAndSize(Me.Controls("DataGridView" & i), Nothing)
        ' The on-screen keyboard opens only on Windows 8 or later when no keyboard is attached;
        ' Leave closes it under the same test.
        If Not IsKeyboardAttached() = True And IsWin8_orhigher() Then OpenVK()
    End Sub

    Private Sub TextBox1_Leave(sender As Object, e As EventArgs) Handles TextBox1.Leave, TextBox2.Leave, TextBox3.Leave, TextBox4.Leave, TextBox5.Leave, TextBox6.Leave, TextBox7.Leave, TextBox8.Leave
        If Not IsKeyboardAttached() = True And IsWin8_orhigher() Then CloseVK()
        Dim tSql As String
        Dim rows As System.Data.DataRow()
        Dim AbDate As String = Me.DateTimePicker1.Value.ToString("yyyy/MM/dd")
        Dim Per As String = Strings.Right(sender.Name, 1)
        Dim TextContent As String = sender.text
        Dim Teacher As String = Replace(MyModule.TeacherName, "'", "''")

        Dim dt As New System.Data.DataTable
        ' The period's TaughtMaterial row is always deleted first, so saving works as a replace,
        ' and clearing the text box leaves the period with no record.
        tSql = "DELETE FROM TaughtMaterial WHERE (Period=" & Per & " AND Dte='" & AbDate & "' AND Teacher = '" & Teacher & "');"
        MyModule.RunSqlAccessR(tSql, -10, 0)
        Dim rowFilter As String = "Teacher = '" & Teacher & "' And Dte = '" & AbDate & "' And Period = " & Per & ""
        rows = mdCopyTablesToPublicVar.TaughtMaterial_.Select(rowFilter)
        For Each rw As DataRow In rows
            mdCopyTablesToPublicVar.TaughtMaterial_.Rows.Remove(rw)
        Next

        ' In VB an empty string equals Nothing, so an empty box exits here after the delete.
        If TextContent = Nothing Then
            Exit Sub
        Else
            Dim dtdate As Date = DateTimePicker1.Value.ToString("yyyy/MM/dd")
            Dim DateDay As String = GetDayNameByDate(DateTimePicker1.Value)

            Dim TmSynd As String = ""
            Dim Subject As String = ""

            ' TmSynd and Subject are copied from the first cached absence of this teacher, date
            ' and period, and stay empty when there is none.
            rowFilter = "Teacher = '" & Teacher & "' And AbDate = '" & AbDate & "' And Period = " & Per & ""

            rows = mdCopyTablesToPublicVar.Absence_.Select(rowFilter)

            If rows.Count > 0 Then
                TmSynd = rows(0)("TmSynd")
                Subject = rows(0)("Subject")
            End If

            tSql = "INSERT INTO TaughtMaterial ( Dte, Period, Content, Teacher, TmSynd, Subject) VALUES ('" & AbDate & "','" & Per & "','" & Replace(TextContent, "'", "''") & "','" & Teacher & "','" & Replace(TmSynd, "'", "''") & "', '" & Replace(Subject, "'", "''") & "');"
            MyModule.RunSqlAccessR(tSql, -10, 0)
            tSql = "SELECT * FROM TaughtMaterial WHERE Dte='" & AbDate & "' and TmSynd= '" & Replace(TmSynd, "'", "''") & "' And Subject= '" & Replace(Subject, "'", "''") & "' And Period = " & Per & " And Teacher='" & Teacher & "'"
            ' Setting ID as the key makes Merge update rows with a matching ID in the cache rather
            ' than add duplicate copies.
            mdCopyTablesToPublicVar.TaughtMaterial_.PrimaryKey = New DataColumn() {mdCopyTablesToPublicVar.TaughtMaterial_.Columns("ID")}
            mdCopyTablesToPublicVar.TaughtMaterial_.Merge(MyModule.RunSqlAccessR(tSql, -10, 0))
        End If
    End Sub

    Private Sub DataGridView1_DataError(sender As System.Object, e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridView1.DataError, DataGridView2.DataError, DataGridView3.DataError, DataGridView4.DataError, DataGridView5.DataError, DataGridView6.DataError, DataGridView7.DataError, DataGridView8.DataError
        MsgBox("Επιτρέπονται μόνο αριθμητικές τιμές.", MsgBoxStyle.Critical, "Error: ")
        ' Clearing the AbsenceID cell makes later deletes and edits on this row match it by date,
        ' period and student.
        sender.CurrentRow.Cells(sender.Columns.Item("AbsenceID").Index).Value = DBNull.Value
    End Sub

End Class
