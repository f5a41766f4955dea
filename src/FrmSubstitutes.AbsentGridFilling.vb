' Builds the day's absence grid for the date in DateTimePicker1 and keeps the substitutes both in
' the database and in the cached Substitutes_ table up to date. FilldgvAbscent first works out
' whether the user is read-only and, if so, pulls the picked date back to the allowed viewing
' limit. It then marks the user's substitutions as viewed and lays out each absent teacher as a
' group of three grid rows. For every period the teacher teaches that has no cover, it stores
' Sub_ExoBD as the substitute. Finally it fills the co-changes grid and the absence count, and
' highlights the user's own cover in red. GetTable only returns an empty table with typed columns.
Partial Public Class FrmSubstitutes
    Inherits System.Windows.Forms.Form

    Private Sub FilldgvAbscent()
        Dim dtDatetoSub As Date
        Dim dtMaxViewDate As Date
        Dim sqlstr As String

        ' The cached extra-duties table is loaded on first use. The following query keeps only the
        ' approved rules that belong to the current teacher.
        If IsNothing(tblExtraDuties_) Then CopyTabletblExtraDuties_()

        Dim ReadOnlyMode As Boolean = True
        Dim Privilages = From Rule In tblExtraDuties_ Where Rule("dtApproved") And Rule("dtTeacherName") = TeacherName

        ' Having an approved rule of type 1, 4 or 16, or a UserPrivilages() result of 0, lifts
        ' read-only mode. Every other user can only view dates up to dtMaxViewDate.
        For Each Privilage As Integer In Privilages.Select(Function(dt) dt("dtType")).Distinct
            If Privilage = 4 Or Privilage = 1 Or Privilage = 16 Then ReadOnlyMode = False
        Next

        If UserPrivilages() = 0 Then ReadOnlyMode = False

        ' Formatting to a date string and parsing it back drops the time of day, so the comparison
        ' below works on whole days only.
        dtDatetoSub = CDate(DateTimePicker1.Value.ToString("yyyy/MM/dd"))

        dtMaxViewDate = CDate(GetDateTimeFromSQLServer().ToString("yyyy/MM/dd"))

        sqlstr = "SELECT maxDateToViewSubstitutes FROM Settings"
        ' The server's date is the default limit. A non-null maxDateToViewSubstitutes in the first
        ' Settings row replaces it.
        Dim Period As DataTable = RunSqlAccessR(sqlstr)
        'can happen that there are bogus information in the current month's substitutes
        'therefore I wont allow to see the substitutes for the whole month in one shot
        'instead I will ask the admin to allow me to see if the substitutes are ok
        If Period.Rows.Count > 0 Then
            If Not IsDBNull(Period.Rows(0).Item("maxDateToViewSubstitutes")) Then
                dtMaxViewDate = CDate(CDate(Period.Rows(0).Item("maxDateToViewSubstitutes")).ToString("yyyy/MM/dd"))
            End If
        End If
        ' The handler is detached while the value is set from code, so this refresh does not run
        ' dtmaxDateToViewSubstitutes_ValueChanged.
        RemoveHandler dtmaxDateToViewSubstitutes.ValueChanged, AddressOf dtmaxDateToViewSubstitutes_ValueChanged
        Me.dtmaxDateToViewSubstitutes.Value = dtMaxViewDate
        AddHandler dtmaxDateToViewSubstitutes.ValueChanged, AddressOf dtmaxDateToViewSubstitutes_ValueChanged

        If ReadOnlyMode Then
            ' Only the picker is moved back. All later queries read DateTimePicker1.Value again
            ' rather than dtDatetoSub, so they use the limited date.
            If dtMaxViewDate < dtDatetoSub Then
                MsgBox("Οι αναπληρώσεις για την ημερομηνία που έχετε επιλέξει δεν είναι έτοιμες.", 0 + 0, "Αναπληρώσεις")
                Me.DateTimePicker1.Value = dtMaxViewDate
            End If
        End If

        ' Single quotes are doubled so a name such as O'Neil stays inside the SQL string literal.
        Dim safeTeacherName As String = Replace(TeacherName, "'", "''")
        ' This marks the rows where the teacher is the substitute. A row matches if FullName is
        ' the plain name, or if the text before " Αντί" is the name.
        sqlstr = "UPDATE Substitutes SET ViewedByTeacher = 1 WHERE (left(FullName,CHARINDEX(' Αντί',FullName))='" & safeTeacherName & "' OR FullName='" & safeTeacherName & "') AND dte ='" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "'"


        RunSqlAccessR(sqlstr)

        Me.Cursor = Cursors.WaitCursor

        'Φόρτωμα datagridview
        If IsNothing(Teachers_) Then CopyTableTeachers_()
        Dim Teachersqry = (From Teachers In Teachers_ Select Teachers("FullName"))

        ' Rows are sorted by the teacher's position in Teachers_. Names missing from that list get
        ' IndexOf -1 and so come first. Ties are sorted by name. AbscentQry2 uses the same
        ' ordering so that each reason row lines up with its teacher row.
        Dim AbscentQry = From AbscentTeachers In AbscentTeachers_ Where AbscentTeachers("AbDate") = DateTimePicker1.Value.ToString("yyyy/MM/dd") Order By Teachersqry.ToList.IndexOf(AbscentTeachers("FullName")), AbscentTeachers("FullName") _
        Select FullName = AbscentTeachers("FullName"), p1 = AbscentTeachers("p1"), p2 = AbscentTeachers("p2"), p3 = AbscentTeachers("p3"), p4 = AbscentTeachers("p4"), p5 = AbscentTeachers("p5"), p6 = AbscentTeachers("p6"), p7 = AbscentTeachers("p7"), p8 = AbscentTeachers("p8")

        Dim SorteddgvAbscent As New DataTable
        SorteddgvAbscent.Columns.Add("Όνομα", Type.GetType("System.String"))
        SorteddgvAbscent.Columns.Add("1", Type.GetType("System.String"))
        SorteddgvAbscent.Columns.Add("2", Type.GetType("System.String"))
        SorteddgvAbscent.Columns.Add("3", Type.GetType("System.String"))
        SorteddgvAbscent.Columns.Add("4", Type.GetType("System.String"))
        SorteddgvAbscent.Columns.Add("5", Type.GetType("System.String"))
        SorteddgvAbscent.Columns.Add("6", Type.GetType("System.String"))
        SorteddgvAbscent.Columns.Add("7", Type.GetType("System.String"))
        SorteddgvAbscent.Columns.Add("8", Type.GetType("System.String"))

        For Each teacher In AbscentQry
            Dim dr As DataRow = SorteddgvAbscent.NewRow
            dr("Όνομα") = teacher.FullName
            dr("1") = teacher.p1
            dr("2") = teacher.p2
            dr("3") = teacher.p3
            dr("4") = teacher.p4
            dr("5") = teacher.p5
            dr("6") = teacher.p6
            dr("7") = teacher.p7
            dr("8") = teacher.p8


            SorteddgvAbscent.Rows.Add(dr)
        Next

        Dim AbscentQry2 = From AbscentTeachers In AbscentTeachers_ Where AbscentTeachers("AbDate") = DateTimePicker1.Value.ToString("yyyy/MM/dd") Order By Teachersqry.ToList.IndexOf(AbscentTeachers("FullName")), AbscentTeachers("FullName") _
        Select r1 = AbscentTeachers("r1"), r2 = AbscentTeachers("r2"), r3 = AbscentTeachers("r3"), r4 = AbscentTeachers("r4"), r5 = AbscentTeachers("r5"), r6 = AbscentTeachers("r6"), r7 = AbscentTeachers("r7"), r8 = AbscentTeachers("r8")

        Dim SorteddgvAbscent2 As New DataTable
        SorteddgvAbscent2.Columns.Add("Όνομα", Type.GetType("System.String"))
        SorteddgvAbscent2.Columns.Add("1", Type.GetType("System.String"))
        SorteddgvAbscent2.Columns.Add("2", Type.GetType("System.String"))
        SorteddgvAbscent2.Columns.Add("3", Type.GetType("System.String"))
        SorteddgvAbscent2.Columns.Add("4", Type.GetType("System.String"))
        SorteddgvAbscent2.Columns.Add("5", Type.GetType("System.String"))
        SorteddgvAbscent2.Columns.Add("6", Type.GetType("System.String"))
        SorteddgvAbscent2.Columns.Add("7", Type.GetType("System.String"))
        SorteddgvAbscent2.Columns.Add("8", Type.GetType("System.String"))

        For Each reason In AbscentQry2
            Dim dr As DataRow = SorteddgvAbscent2.NewRow
            dr("Όνομα") = ""
            dr("1") = reason.r1
            dr("2") = reason.r2
            dr("3") = reason.r3
            dr("4") = reason.r4
            dr("5") = reason.r5
            dr("6") = reason.r6
            dr("7") = reason.r7
            dr("8") = reason.r8
            SorteddgvAbscent2.Rows.Add(dr)
        Next


        ' Starting from the teacher rows, a blank row is inserted before each teacher row and a
        ' reason row after it. For teachers A and B the result is blank, A, reasons A, blank, B,
        ' reasons B. So the row index mod 3 is 0 for the substitute row, 1 for the teacher row and
        ' 2 for the reason row.
        Dim dgvAbscent2 As DataTable = SorteddgvAbscent.Copy
        Dim rowcount As Integer = 0
        Dim j As Integer = 0

        For Each row As DataRow In SorteddgvAbscent.Rows
            Dim newrow As DataRow = dgvAbscent2.NewRow
            Dim newrow2 As DataRow = dgvAbscent2.NewRow
            newrow2.ItemArray = SorteddgvAbscent2.Copy.Rows(rowcount).ItemArray
            rowcount = rowcount + 1
            dgvAbscent2.Rows.InsertAt(newrow, j)
            j = j + 2
            dgvAbscent2.Rows.InsertAt(newrow2, j)
            j = j + 1
        Next

        Dim dte As String = DateTimePicker1.Value.ToString("yyyy/MM/dd")

        'Φορτωμα λιστας αναπληρωσεων
        Dim subs = From Substitutes In Substitutes_ Where
        Substitutes.Field(Of String)("dte") = dte Select
        FullName = Substitutes("FullName"), SubPeriod = Substitutes("Period"), SubToWho = Substitutes("SubToWho")

        ' The table is reused to hold that day's substitutions from the local cache, with Period
        ' typed as an integer.
        SorteddgvAbscent = New DataTable
        SorteddgvAbscent.Columns.Add("FullName", Type.GetType("System.String"))
        SorteddgvAbscent.Columns.Add("Period", Type.GetType("System.Int32"))
        SorteddgvAbscent.Columns.Add("SubToWho", Type.GetType("System.String"))


        For Each substitute In subs
            Dim dr As DataRow = SorteddgvAbscent.NewRow
            dr("FullName") = substitute.FullName
            dr("Period") = substitute.SubPeriod
            dr("SubToWho") = substitute.SubToWho
            SorteddgvAbscent.Rows.Add(dr)
        Next

        ' Period is used as a column index, so period 3 writes to column "3". The substitute's
        ' name goes into the blank row just above the teacher's row. Blank rows hold DBNull and
        ' reason rows hold an empty name, so only teacher rows can match SubToWho.
        For Each row As DataRow In SorteddgvAbscent.Rows
            'Ψαξιμο για αντικατεστημένο καθηγητή
            For i = 0 To dgvAbscent2.Rows.Count - 1
                If Not IsDBNull(dgvAbscent2.Rows(i)("Όνομα")) Then
                    If dgvAbscent2.Rows(i)("Όνομα") = row("SubToWho") Then
                        dgvAbscent2.Rows(i - 1).Item(row("Period")) = row("FullName")
                    End If
                End If
            Next
        Next

        ' The column is removed only after the substitutes are filled in, so a period-8
        ' substitution never targets a missing column.
        If NoOfPer = 7 Then
            'Αφαιρεση περιοδου 8, στην περιπτωση που το προγραμμα ειναι 7πλο
            dgvAbscent2.Columns.Remove("8")
        End If

        dgvAbscent.DataSource = dgvAbscent2
        dgvAbscent.ClearSelection()
        dgvAbscent.AutoResizeColumns()

        'COLOR CODE dgvAbscent
        ' Color Cells
        Dim rowstatus As Color
        ' The colour flips at the start of each group of three rows. rowstatus starts as the empty
        ' Color, so the first group is Bisque, the second Beige, and so on.
        For count As Integer = 0 To dgvAbscent.RowCount - 1
            If count Mod 3 = 0 Then
                If rowstatus = Color.Bisque Then
                    rowstatus = Color.Beige
                Else
                    rowstatus = Color.Bisque

                End If
            End If
            dgvAbscent.Rows(count).DefaultCellStyle.BackColor = rowstatus
        Next

        Dim periodcount As Integer
        Dim abscent As String
        ' This visits only teacher rows (1, 4, 7, ...). A non-empty period cell means the absent
        ' teacher had a lesson in that period.
        For count As Integer = 1 To dgvAbscent.Rows.Count - 1 Step 3
            periodcount = NoOfPer
            For count2 As Integer = 1 To periodcount
                If dgvAbscent.Item(count2, count).Value <> "" Then
                    ' The handler is detached so that writing the default substitute into the grid
                    ' does not start the user-edit logic of DgvAbscent_CellValueChanged.
                    RemoveHandler dgvAbscent.CellValueChanged, AddressOf DgvAbscent_CellValueChanged
                    If IsDBNull(dgvAbscent.Item(count2, count - 1).Value) Then dgvAbscent.Item(count2, count - 1).Value = ""
                    If dgvAbscent.Item(count2, count - 1).Value = "" Then

                        ' An uncovered period gets Sub_ExoBD. Any old rows for that date, period
                        ' and absent teacher are removed from the database and from Substitutes_
                        ' before the new row is inserted, so each slot keeps a single entry. The
                        ' new row is saved with ViewedByTeacher = 0.
                        dgvAbscent.Item(count2, count - 1).Value = Sub_ExoBD

                        abscent = CStr(dgvAbscent.Item(0, count).Value)
                        Dim safeAbscent As String = Replace(abscent, "'", "''")
                        sqlstr = "DELETE FROM Substitutes WHERE dte='" & dte & "' AND Period=" & count2 & " AND SubToWho='" & safeAbscent & "';"
                        RunSqlAccessR(sqlstr)
                        UpdateLastDateTimeSaved()
                        'Delete to local table too...
                        Dim seltoDelete As String = "dte='" & dte & "' AND Period=" & count2 & " AND SubToWho='" & safeAbscent & "'"
                        Dim RowsToDelete() As DataRow
                        RowsToDelete = Substitutes_.Select(seltoDelete)
                        For Each rowtoDelete As DataRow In RowsToDelete
                            Substitutes_.Rows.Remove(rowtoDelete)
                        Next

                        sqlstr = "INSERT INTO Substitutes ( FullName, dte, Period, SubToWho, ViewedByTeacher ) SELECT '" & Replace(Sub_ExoBD, "'", "''") & "', '" & dte & "', '" & count2 & "','" & safeAbscent & "'," & 0 & ";"
                        RunSqlAccessR(sqlstr)
                        UpdateLastDateTimeSaved()

                        Dim drSubs As DataRow = Substitutes_.NewRow
                        drSubs("FullName") = Sub_ExoBD
                        drSubs("dte") = dte
                        drSubs("Period") = count2
                        drSubs("SubToWho") = abscent
                        Substitutes_.Rows.Add(drSubs)

                    End If
                    AddHandler dgvAbscent.CellValueChanged, AddressOf DgvAbscent_CellValueChanged
                End If
            Next
        Next

        'Find all the changes that were made this day
        SorteddgvAbscent = New DataTable
        ' If auto is set, the co-changes grid is not rebound, which avoids the message box that
        ' loading it would show.
        SorteddgvAbscent = CalculateMultipleReplacements()
        If Not auto Then
            'If the options form is call with keypad auto make auto = true so as not to load dgvCoChanges
            'Because a messagebox will pop up
            dgvCoChanges.DataSource = SorteddgvAbscent
            dgvCoChanges.ClearSelection()
        End If


        dgvCoChanges.AutoResizeColumns()

        'Add colour codes
        AddColourCodesToReplacements()

        'add count to lblSumAbscent
        Dim gender = From AbscentTeachers In AbscentTeachers_ Where AbscentTeachers("AbDate") = dte _
        Group By AbDate = AbscentTeachers("AbDate") Into Group _
        From grp In Group Select Group.Count

        SorteddgvAbscent = New DataTable
        SorteddgvAbscent.Columns.Add("CountOfFullName", Type.GetType("System.Int32"))

        'SUMMARIZE

        For Each Count In gender
            Dim dr As DataRow = SorteddgvAbscent.NewRow
            dr("CountOfFullName") = Count
            SorteddgvAbscent.Rows.Add(dr)
        Next

        If SorteddgvAbscent.Rows.Count > 0 Then lblSumAbscent.Text = SorteddgvAbscent.Rows(0).Item("CountOfFullName")

        'χρωμα απουσιων
        For counter As Integer = 0 To dgvAbscent.Columns.Count - 1
            ' Sorting is turned off because reordering the rows would break up the three-row
            ' groups that the other code relies on.
            dgvAbscent.Columns(counter).SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        For Each dgvr As DataGridViewRow In dgvAbscent.Rows
            ' Only substitute rows are checked. The name is the whole value or the text before "
            ' Αντί". On a match, the cell and the teacher and reason cells below it turn red.
            If dgvr.Index Mod 3 = 0 Then
                For Each cell As DataGridViewCell In dgvr.Cells
                    Dim AbscentT As String = Nothing
                    If Not IsDBNull(cell.Value) Then
                        If cell.Value.ToString.Contains(" Αντί") Then
                            AbscentT = Strings.Left(CStr(cell.Value), InStr(CStr(cell.Value), " Αντί") - 1)

                        Else
                            AbscentT = (CStr(cell.Value))
                        End If
                    End If

                    If AbscentT = TeacherName Then
                        'change teacher color when show full
                        cell.Style.BackColor = Color.Red
                        dgvAbscent.Rows(cell.RowIndex + 1).Cells(cell.ColumnIndex).Style.BackColor = Color.Red
                        dgvAbscent.Rows(cell.RowIndex + 2).Cells(cell.ColumnIndex).Style.BackColor = Color.Red
                    End If
                Next
            End If
        Next

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Returns an empty table with typed columns: serial number, absent teacher, change,
    ''' substitute, new and old period, the teacher replaced, and class or co-teaching. Callers fill
    ''' in the rows.
    ''' </summary>
    Public Function GetTable() As DataTable

        ' Create table.
        Dim table As New DataTable

        ' Create the typed columns in the DataTable.
        table.Columns.Add("Α/Α", GetType(Integer))
        table.Columns.Add("Απών", GetType(String))
        table.Columns.Add("Αλλαγή", GetType(String))
        table.Columns.Add("Αντικαταστάτης", GetType(String))
        table.Columns.Add("Περίοδος Νέα", GetType(Integer))
        table.Columns.Add("Αντί", GetType(String))
        table.Columns.Add("Περίοδος Παλιά", GetType(Integer))
        table.Columns.Add("Τμήμα/Συνδιδασκαλία", GetType(String))
        Return table

    End Function
End Class
