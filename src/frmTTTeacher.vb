''' <summary>
''' Lists teachers in one grid and, for the teachers selected there, builds a weekly grid of periods
''' by weekday from the timetable rows, with a line showing when and where the current teacher was
''' last seen. LoadTeachers fills dgvTeachers either alphabetically or grouped under specialty
''' headings, and runs on load and whenever either radio button changes. Each selection change calls
''' multipleTeachersSelected, which rebuilds dgvTeacherProgram and then calls LastSeen. LastSeen
''' reads dgvTeachers.CurrentCell, not the whole selection, and its label changes re-position the
''' labels side by side.
''' </summary>
Public Class frmTTTeacher

    Private Sub frmTeacher_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadTeachers()
    End Sub

    Private Sub LoadTeachers()

        ' Left outer join on PMP: a teacher with no matching user still appears, with the
        ' unknown-specialty text. The FullName ordering here carries into the per-specialty lists
        ' below, because the Where there keeps this order.
        Dim Result = (From Teachers In Teachers_
                     Group Join Users In tblUsers_
                     On Teachers("PMP") Equals Users("userPMP")
                     Into grp = Group
                     From g In grp.DefaultIfEmpty
                     Order By Teachers("FullName")
                     Select FullName = Teachers("FullName"),
                            userSpecialty = If(g Is Nothing, "Άγνωστη Ειδικότητα", g("userSpecialty"))).ToList()

        Dim myTable As New DataTable
        Dim myRow As DataRow

        myTable.Columns.Add("Όνομα", Type.GetType("System.String"))

        If rbSpecOrder.Checked = True Then

            Dim ListOfTeachers As List(Of Object)
            ' The first sort key is 1 only for the unknown specialty, so that group goes last and
            ' the rest sort by name. Distinct leaves one entry per specialty.
            ListOfTeachers = (From q In Result
                              Order By If(q.userSpecialty = "Άγνωστη Ειδικότητα", 1, 0), q.userSpecialty
                              Select q.userSpecialty).Distinct().ToList()

            For Each SpecRest In ListOfTeachers

                ' The specialty goes into the same single column as a heading row above its
                ' teachers. Selecting a heading therefore passes its text on as if it were a
                ' teacher name.
                myRow = myTable.NewRow
                myRow("Όνομα") = SpecRest
                myTable.Rows.Add(myRow)

                Dim ListOfTeachersRest = (From q In Result
                   Where q.userSpecialty = SpecRest
                   Select q.FullName).ToList()

                For Each j In ListOfTeachersRest
                    myRow = myTable.NewRow
                    myRow("Όνομα") = j
                    myTable.Rows.Add(myRow)
                Next

            Next

        Else
            For Each s In Result
                myRow = myTable.NewRow
                myRow("Όνομα") = s.FullName
                myTable.Rows.Add(myRow)
            Next
        End If

        dgvTeachers.DataSource = myTable
        dgvTeachers.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

    End Sub

    Private Sub dgvTeachers_Click(sender As Object, e As EventArgs) Handles dgvTeachers.Click
        ' Clicking the grid gives it focus.
        dgvTeachers.Select()
    End Sub

    Private Sub dgvTeacherProgram_Click(sender As Object, e As EventArgs) Handles dgvTeacherProgram.Click
        dgvTeacherProgram.Select()
    End Sub

    Private Sub dgvTeachers_SelectionChanged(sender As Object, e As EventArgs) Handles dgvTeachers.SelectionChanged
        multipleTeachersSelected()
    End Sub

    Private Sub multipleTeachersSelected()

        ' Without a current cell or selection there is nothing to show, so both grids keep their
        ' previous content.
        If IsNothing(dgvTeachers.CurrentCell) Then Exit Sub

        If dgvTeachers.SelectedCells.Count = 0 Then Exit Sub

        Cursor = Cursors.WaitCursor

        Dim dtTeacherTimeTables As DataTable
        dtTeacherTimeTables = Nothing

        Dim myFullTeacherDayNames() As String = {"Δευτέρα", "Τρίτη", "Τετάρτη", "Πέμπτη", "Παρασκευή"}

        Dim TeachersArray() As String = Nothing

        ' Each selected cell adds one name: the array grows by one slot each time, and the label
        ' collects "name, " pieces.
        For Each c As DataGridViewCell In dgvTeachers.SelectedCells
            If IsNothing(TeachersArray) Then
                lblTeacher.Text = ""
                ReDim TeachersArray(0)
                TeachersArray(0) = c.Value
            Else
                ReDim Preserve TeachersArray(TeachersArray.Length)
                TeachersArray(TeachersArray.Length - 1) = c.Value
            End If
            lblTeacher.Text &= TeachersArray(TeachersArray.Length - 1) & ", "
        Next

        ' Drops the trailing separator, e.g. "A, B, " becomes "A, B".
        If lblTeacher.Text.Length > 0 Then lblTeacher.Text = Strings.Left(lblTeacher.Text, lblTeacher.Text.Length - 2)

        ' One row per distinct period, in period order. Each row is keyed on Περ, so the Merge
        ' below matches rows by period.
        Dim lst As IEnumerable(Of Object) =
            (From TimeTable In TimeTable_
            Order By TimeTable("Period")
            Select TimeTable("Period")).Distinct()

        dtTeacherTimeTables = New DataTable

        With dtTeacherTimeTables
            .Columns.Add("Περ", Type.GetType("System.String"))
        End With

        Dim myRow As DataRow

        For Each s In lst
            myRow = dtTeacherTimeTables.NewRow
            myRow("Περ") = s
            dtTeacherTimeTables.Rows.Add(myRow)
        Next

        dtTeacherTimeTables.PrimaryKey = {dtTeacherTimeTables.Columns("Περ")}

        ' The loop runs through each weekday, then through each selected teacher. Each pass merges
        ' a temporary table whose second column is named after the day, so the first merge for a
        ' day adds that column.
        For Each TimProg As String In myFullTeacherDayNames

            For Each TeaName As String In TeachersArray

                Dim listTT = From TimeTable In TimeTable_
                             Where TimeTable("TeacherName") = TeaName And TimeTable("Day") = TimProg
                             Order By TimeTable("Period")
                             Select Period = TimeTable("Period"), Day = TimeTable("Day"), TmSynd = TimeTable("TmSynd"), Subject = TimeTable("Subject"), Room = TimeTable("Room")

                Dim dtTempTeacherTimeTable As New DataTable
                With dtTempTeacherTimeTable
                    .Columns.Add("Περ", Type.GetType("System.String"))
                    .Columns.Add(TimProg, Type.GetType("System.String"))
                End With

                For Each j In listTT

                    ' Slots with an empty TmSynd are skipped. "---" is shown as it is, and any
                    ' other value goes through GetRightTmSynd with today's date.
                    If j.TmSynd <> "" Then

                        Dim myNewRow As DataRow
                        myNewRow = dtTempTeacherTimeTable.NewRow()
                        myNewRow("Περ") = j.Period

                        Dim myTmSynd As String = j.TmSynd

                        If j.TmSynd <> "---" Then
                            myTmSynd = GetRightTmSynd(TeaName, Date.Today, j.TmSynd)
                        End If

                        ' The day column exists once an earlier teacher has been merged for this
                        ' day. The cell text already there, at row index Period - 1, is then
                        ' copied, so the texts of several teachers add up.
                        If Not IsNothing(dtTeacherTimeTables.Columns(TimProg)) Then
                            myNewRow(TimProg) = dtTeacherTimeTables.Rows(j.Period - 1)(TimProg)
                        End If

                        ' With several cells selected, each teacher adds a line such as "A (x)".
                        ' If A and B both have Monday period 3, the second pass reads "A (x)" and
                        ' appends "B (y)". With one cell, the cell instead holds TmSynd, Subject
                        ' and Room on three lines.
                        If dgvTeachers.SelectedCells.Count > 1 Then
                            myNewRow(TimProg) += TeaName & " (" & myTmSynd & ")" & vbNewLine
                        Else
                            myNewRow(TimProg) = IIf(myTmSynd <> "", myTmSynd & vbNewLine & j.Subject & vbNewLine & j.Room, "")
                        End If

                        dtTempTeacherTimeTable.Rows.Add(myNewRow)

                    End If

                Next

                ' Merge matches rows on the target's Περ key, so the day value lands in the
                ' existing period row.
                dtTeacherTimeTables.Merge(dtTempTeacherTimeTable)

            Next

        Next

        dgvTeacherProgram.DataSource = dtTeacherTimeTables
        ' Columns size to their text, wrap multi-line cells and cannot be sorted. The period
        ' column is then fixed at 20 pixels wide.
        For Each c As DataGridViewColumn In dgvTeacherProgram.Columns
            c.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            c.DefaultCellStyle.WrapMode = DataGridViewTriState.True
            c.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        dgvTeacherProgram.AutoResizeRows()
        dgvTeacherProgram.Columns(0).Width = 20

        LastSeen()

        Cursor = Cursors.Default

    End Sub

    Private Sub LastSeen()
        'Εμφανίζει την ημερομηνία- ώρα που παρουσιάστηκε τελευταία φορά χρήστης

        lblTeacherName.Text = ""
        lblRoom.Text = "Άγνωστη Αίθουσα"
        lblDate.Text = "Άγνωστη Ημερομηνία"

        ' The name's quotes are doubled so it fits inside the SQL string literal. The query
        ' returns only the rows with that teacher's latest LastAccessDate.
        lblTeacherName.Text = dgvTeachers.CurrentCell.Value
        Dim safeTeacherName As String = Replace(CStr(dgvTeachers.CurrentCell.Value), "'", "''")
        Dim tempSQL = "SELECT [PID], [CurrentRoom], [CurrentRoomCount], [CurrentTeacher], [CurrentTeacherCount], [LastAccessDate] FROM [tblComputerUsers] WHERE LastAccessDate=(SELECT MAX([LastAccessDate]) AS MaxLastAccessDate FROM [tblComputerUsers] WHERE LastTeacherName='" & safeTeacherName & "')  AND LastTeacherName='" & safeTeacherName & "'"
        Dim dt As DataTable = RunSqlAccessR(tempSQL, -10, 0)

        If dt.Rows.Count > 0 Then

            ' Shows the weekday name, the date as dd/MM/yyyy and a 24-hour time.
            lblDate.Text = CDate(dt.Rows(0)!LastAccessDate).ToString("dddd dd/MM/yyyy, HH:mm")
            Dim lblCurrentRoom As String = ""
            Dim lblCurrentRoomCount As Integer = 0
            Dim lblCurrentTeacher As String = ""
            Dim lblCurrentTeacherCount As Integer = 0

            If dt.Rows.Count > 0 Then
                lblCurrentRoom = dt.Rows(0)!CurrentRoom
                lblCurrentRoomCount = dt.Rows(0)!CurrentRoomCount
                lblCurrentTeacher = dt.Rows(0)!CurrentTeacher
                lblCurrentTeacherCount = dt.Rows(0)!CurrentTeacherCount
            End If

            ' A teacher count over 25 wins over a room count over 10. With counts 30 and 50 the
            ' owner is shown; with 5 and 8 the unknown-room text stays.
            If lblCurrentTeacherCount > 25 Then
                lblRoom.Text = "Ο υπολογιστής ανήκει στο χρήστη: " & lblCurrentTeacher
            ElseIf (lblCurrentRoomCount > 10) Then
                lblRoom.Text = "Ο υπολογιστής βρίκεται στην αίθουσα: " & lblCurrentRoom
            End If
        End If

    End Sub

    ''' <summary>
    ''' Places the labels left to right, each starting at the previous one's right edge, whenever
    ''' any of their texts changes.
    ''' </summary>
    Private Sub lbl_TextChanged(sender As Object, e As EventArgs) Handles lblRoom.TextChanged, lblDate.TextChanged, lblTeacherName.TextChanged
        Label1.Left = lblTeacherName.Left + lblTeacherName.Width
        lblDate.Left = Label1.Left + Label1.Width
        lblRoom.Left = lblDate.Left + lblDate.Width
    End Sub

    ''' <summary>
    ''' Switching options fires CheckedChanged on both radio buttons, so the list is rebuilt twice.
    ''' </summary>
    Private Sub rbAlphaOrder_CheckedChanged(sender As Object, e As EventArgs) Handles rbAlphaOrder.CheckedChanged
        LoadTeachers()
    End Sub

    Private Sub rbSpecOrder_CheckedChanged(sender As Object, e As EventArgs) Handles rbSpecOrder.CheckedChanged
        LoadTeachers()
    End Sub

End Class
