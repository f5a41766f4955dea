' Records, for each absence date, whether every absent teacher was away all day, a numeric reason
' and comments, and adds summary statistics, per-teacher breakdowns, absence charts and a printed
' list for one date. The date picker drives LoaddgvAbsentsReasonsPerDate, which merges that day's
' AbscentTeachers names with any saved Substitutes_Reasons rows into an in-memory table.
' SaveChanges writes the grid back as an update or insert per name and date. The is_Dirty flag is
' set by handlers that AddDirtyEvent attaches to input controls and is cleared after each load or
' save; it decides when a date change, tab switch or form close asks to save. Tab pages two and
' three rebuild their content each time they are shown, and printing pages through the same
' per-date table, using CurrRecord as the resume point between PrintPage calls.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Globalization
Imports System.Windows.Forms.VisualStyles

Public Class frmSubstitutes_Reason
    ''' <summary>
    ''' True once any hooked input control changes after the last load or save. Every save prompt
    ''' and SaveChanges itself check it, and a trailing "*" in the window title mirrors it.
    ''' </summary>
    Dim is_Dirty As Boolean = False
    Dim NextPage As Boolean
    ''' <summary>
    ''' Index, in the sorted print table, of the first row the next PrintPage call draws. It is
    ''' reset to 0 before each print run and moved forward when a page fills.
    ''' </summary>
    Dim CurrRecord As Integer
    Dim CurrPage As Integer
    Dim LastRec As Integer
    ''' <summary>
    ''' Date whose rows are currently in the reasons grid. SaveChanges writes against this date
    ''' rather than the picker's value, so a save prompted by a date change still stores the edits
    ''' under the date they were made for.
    ''' </summary>
    Dim loadedAbsentDate As Date

    ''' <summary>
    ''' Shared handler for every hooked change event. The title check appends the "*" only once,
    ''' however many events fire.
    ''' </summary>
    Private Sub SetIsDirty(sender As Object, e As EventArgs)
        is_Dirty = True

        Dim fname As String = Me.Text
        If Microsoft.VisualBasic.Right(fname, 1) <> "*" Then
            Me.Text = Me.Text & "*"
        End If
    End Sub
    ''' <summary>
    ''' Undoes SetIsDirty: it resets the flag and strips one trailing "*" from the title if present,
    ''' so calling it on a clean form changes nothing.
    ''' </summary>
    Private Sub ClearSetIsDirty()
        is_Dirty = False
        Dim fname As String = Me.Text
        If Microsoft.VisualBasic.Right(fname, 1) = "*" Then
            Me.Text = Microsoft.VisualBasic.Left(fname, fname.Length - 1)
        End If
    End Sub
    ''' <summary>
    ''' Walks the control tree depth-first from ctrl and attaches SetIsDirty to change events of
    ''' text boxes, combo boxes, grids (cell edits and user row deletions) and check boxes. Radio
    ''' buttons and the date picker are none of these types, so they never mark the form dirty. Load
    ''' calls it once, after the first grid fill, so the initial binding does not count as an edit;
    ''' a second call would attach every handler twice.
    ''' </summary>
    Private Sub AddDirtyEvent(ctrl As Control)
        For Each control As Control In ctrl.Controls
            If TypeOf control Is TextBox Then
                Dim t As TextBox = TryCast(control, TextBox)
                AddHandler t.TextChanged, AddressOf SetIsDirty
            End If
            If TypeOf control Is ComboBox Then
                Dim t As ComboBox = TryCast(control, ComboBox)
                AddHandler t.SelectedIndexChanged, AddressOf SetIsDirty
            End If
            If TypeOf control Is DataGridView Then
                Dim t As DataGridView = TryCast(control, DataGridView)
                AddHandler t.CellValueChanged, AddressOf SetIsDirty
                AddHandler t.UserDeletedRow, AddressOf SetIsDirty
            End If
            If TypeOf control Is CheckBox Then
                Dim t As CheckBox = TryCast(control, CheckBox)
                AddHandler t.CheckedChanged, AddressOf SetIsDirty
            End If


            ' Recursing into containers such as tab pages and panels means nested inputs are
            ' hooked too.
            If control.Controls.Count > 0 Then
                AddDirtyEvent(control)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Order matters here: the save prompt runs while the grid still holds the old date's rows and
    ''' loadedAbsentDate still names that date, and only then is the new date loaded.
    ''' </summary>
    Private Sub dtpSelectAbsentDate_ValueChanged(sender As Object, e As EventArgs) Handles dtpSelectAbsentDate.ValueChanged
        If is_Dirty Then
            checkIfSaveNeeded()
        End If

        LoaddgvAbsentsReasonsPerDate(dtpSelectAbsentDate.Value)

        ' The flag is cleared unconditionally, so if the user answered No the old edits are
        ' discarded and the new date starts clean.
        ClearSetIsDirty()
    End Sub
    ''' <summary>
    ''' Fills the reasons grid for one date and records that date in loadedAbsentDate for later
    ''' saves.
    ''' </summary>
    Private Sub LoaddgvAbsentsReasonsPerDate(dt As Date)
        Dim dgv As New DataTable


        dgv = LoadAbsentsReasonsPerDate(dt)

        dgvAbsentsReasonsPerDate.DataSource = dgv
        dgvAbsentsReasonsPerDate.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        ' Replaces the numeric reason column with a drop-down whose items come from
        ' AbsentTeachersReasonsDic, so the user picks a text while the cell keeps the integer key.
        changedgvColumnToCombo(dgvAbsentsReasonsPerDate, "Αιτιολογία", AbsentTeachersReasonsDic)
        loadedAbsentDate = dt

    End Sub
    ''' <summary>
    ''' Builds the per-date table in two passes. The first adds one row per distinct absent name
    ''' with the other three columns null. The second fills those columns, for each name, from the
    ''' saved Substitutes_Reasons row for that name and date. A name with no saved row keeps nulls,
    ''' which SaveChanges turns into False and 0 and the printout shows as "Άγνωστο". If several
    ''' saved rows match, the last one read wins.
    ''' </summary>
    Private Function LoadAbsentsReasonsPerDate(dt As Date) As DataTable
        Dim sDT As DataTable = Nothing
        Dim dgv As New DataTable
        dgv.Columns.Add("Όνομα Απόντα", Type.GetType("System.String"))
        dgv.Columns.Add("Όλη Μέρα", Type.GetType("System.Boolean"))
        dgv.Columns.Add("Αιτιολογία", Type.GetType("System.Int32"))
        dgv.Columns.Add("Σχόλια", Type.GetType("System.String"))

        sDT = Loaddabsentsperdate(dt)

        For Each dr As DataRow In sDT.Rows
            Dim dgvr As DataRow = dgv.NewRow()
            dgvr("Όνομα Απόντα") = dr("FullName")
            dgv.Rows.Add(dgvr)
        Next

        For Each row As DataRow In dgv.Rows
            Dim tn As String = row("Όνομα Απόντα")

            ' One query runs per absent name; sDT is reused because the first pass no longer needs
            ' it.
            sDT = loadSavedReasons(tn, dt)

            For Each dr As DataRow In sDT.Rows
                row("Όλη Μέρα") = dr("FullPart")
                row("Αιτιολογία") = dr("reason")
                row("Σχόλια") = dr("comments")
            Next
        Next


        Return dgv
    End Function
    ''' <summary>
    ''' Returns the distinct names absent on dt, leaving out any FullName that appears in
    ''' Students.Class. The date is matched as text in yyyy/MM/dd form. In a .NET format string "/"
    ''' is the current culture's date separator, so the stored values and this format must agree.
    ''' </summary>
    Private Function Loaddabsentsperdate(dt As Date) As DataTable
        Dim sqlstr As String = "SELECT DISTINCT FullName FROM [AbscentTeachers] WHERE FullName not in (SELECT Class FROM Students) AND AbDate='" & dt.ToString("yyyy/MM/dd") & "'"
        Dim sDT As DataTable = RunSqlAccessR(sqlstr, -10, 0)

        Return sDT
    End Function
    ''' <summary>
    ''' Looks up saved reasons for one name and date. Single quotes in the name are doubled so the
    ''' name fits inside the SQL string literal.
    ''' </summary>
    Private Function loadSavedReasons(tn As String, dt As Date) As DataTable
        Dim sqlstr As String = "Select * FROM Substitutes_Reasons Where FullName ='" & Replace(tn, "'", "''") & "' AND AbDate='" & dt.ToString("yyyy/MM/dd") & "'"
        Dim sDT As DataTable = RunSqlAccessR(sqlstr, -10, 0)

        Return sDT
    End Function



    ''' <summary>
    ''' Stale reason rows are purged first, then the grid is filled, and only then are change
    ''' handlers attached, so the first load is not seen as an edit.
    ''' </summary>
    Private Sub frmSubstitutes_Reason_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DeleteRemovedAbsents()
        LoaddgvAbsentsReasonsPerDate(dtpSelectAbsentDate.Value)

        AddDirtyEvent(Me)
    End Sub
    ''' <summary>
    ''' Deletes every Substitutes_Reasons row whose date and name no longer match any
    ''' AbscentTeachers row; a left join finds them because the joined name is null. Being Shared,
    ''' it can run without a form instance.
    ''' </summary>
    Public Shared Sub DeleteRemovedAbsents()
        Dim sqlstr = "DELETE  FROM [Substitutes_Reasons] WHERE Substitutes_ReasonsID IN (SELECT  [Substitutes_ReasonsID] FROM [Substitutes_Reasons] left join AbscentTeachers on Substitutes_Reasons.AbDate=AbscentTeachers.AbDate and Substitutes_Reasons.FullName=AbscentTeachers.FullName WHERE AbscentTeachers.FullName IS Null)"
        RunSqlAccessR(sqlstr, -10, 0)
    End Sub
    ''' <summary>
    ''' Swaps the named bound column for a combo-box column at the same position. A two-column
    ''' lookup table (key, text) is built from Values. The new column binds to the same data column
    ''' through DataPropertyName, stores the key through ValueMember and shows the text through
    ''' DisplayMember. Example: with Values {1: "A"}, a cell holding 1 shows "A".
    ''' </summary>
    Private Sub changedgvColumnToCombo(ByVal Datagridview1 As DataGridView, ByVal ColumnName As String, ByVal Values As Dictionary(Of Integer, String))

        Dim dtCombo As New DataTable
        dtCombo.Columns.Add("key", Type.GetType("System.Int32"))
        dtCombo.Columns.Add(ColumnName, Type.GetType("System.String"))

        For Each kv In Values
            Dim drnew As DataRow = dtCombo.NewRow
            drnew.Item("key") = kv.Key
            drnew.Item(ColumnName) = kv.Value
            dtCombo.Rows.Add(drnew)
        Next

        ' Position of the existing column, so the combo column goes where the old one was. It
        ' stays 0 if no column has that name.
        Dim index As Integer = 0
        For Each t As DataGridViewColumn In Datagridview1.Columns
            If t.Name = ColumnName Then
                index = t.Index
                Exit For
            End If
        Next

        Datagridview1.Columns.Remove(ColumnName)
        Dim cbocolumn As New DataGridViewComboBoxColumn
        With cbocolumn
            .DataPropertyName = ColumnName
            .HeaderText = ColumnName
            .Name = ColumnName
            .DataSource = dtCombo
            .ValueMember = "key"
            .DisplayMember = ColumnName

        End With
        Datagridview1.Columns.Insert(index, cbocolumn)


    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        SaveChanges()

    End Sub

    ''' <summary>
    ''' Writes every grid row back as an upsert keyed by name and loadedAbsentDate: a SELECT checks
    ''' for an existing row, then an UPDATE or an INSERT follows. Every row is written, changed or
    ''' not. With an empty grid it does nothing at all, and on a clean form it only reports that
    ''' nothing was saved.
    ''' </summary>
    Private Sub SaveChanges()
        If dgvAbsentsReasonsPerDate.Rows.Count > 0 Then
            If is_Dirty Then
                For Each r As DataGridViewRow In dgvAbsentsReasonsPerDate.Rows
                    Dim fullName As String = r.Cells("Όνομα Απόντα").Value
                    Dim abDate As Date = loadedAbsentDate
                    ' Unset cells become False and reason 0, so a saved row never holds nulls in
                    ' these fields.
                    Dim fullPart As Boolean = If(IsDBNull(r.Cells("Όλη Μέρα").Value), False, r.Cells("Όλη Μέρα").Value)
                    Dim reason As Integer = If(IsDBNull(r.Cells("Αιτιολογία").Value), 0, r.Cells("Αιτιολογία").Value)
                    ' Double and single quotes are removed from the comments rather than escaped,
                    ' because the text goes directly inside a quoted SQL literal. Saved comments
                    ' therefore never contain quote characters.
                    Dim Comments As String = r.Cells("Σχόλια").Value.ToString.Replace("""", "").Replace("'", "")

                    Dim sqlstr = "SELECT * FROM [Substitutes_Reasons] WHERE FullName='" & Replace(fullName, "'", "''") & "' AND AbDate='" & abDate.ToString("yyyy/MM/dd") & "'"
                    Dim exDT As DataTable = RunSqlAccessR(sqlstr, -10, 0)

                    If exDT.Rows.Count > 0 Then

                        ' Booleans are written as 1 or 0.
                        sqlstr = "UPDATE Substitutes_Reasons SET FullPart = " & If(fullPart, 1, 0) & ", reason = " & reason & ", comments = '" & Comments & "' WHERE FullName='" & Replace(fullName, "'", "''") & "' AND AbDate='" & abDate.ToString("yyyy/MM/dd") & "'"
                        exDT = RunSqlAccessR(sqlstr, -10, 0)
                    Else

                        sqlstr = "INSERT INTO Substitutes_Reasons (AbDate, FullName, FullPart, reason, comments) VALUES ('" & abDate.ToString("yyyy/MM/dd") & "', '" & Replace(fullName, "'", "''") & "', " & If(fullPart, 1, 0) & ", " & reason & ", '" & Comments & "')"
                        exDT = RunSqlAccessR(sqlstr, -10, 0)
                    End If

                Next

                ClearSetIsDirty()
                MsgBox("Η αποθήκευση ολοκληρώθηκε με επιτυχία.", vbOKOnly, "Αποθήκευση")
            Else
                MsgBox("Δεν έχουν γίνει αλλαγές. Η αποθήκευση δεν πραγματοποιήθηκε.", vbOKOnly, "Αποθήκευση")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Yes saves and lets the form close, Cancel keeps it open through e.Cancel, and No closes
    ''' without saving.
    ''' </summary>
    Private Sub frmSubstitutes_Reason_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Moving focus from the grid to the button ends any cell edit in progress and commits it,
        ' so its change event can set is_Dirty before the flag is checked.
        btnSave.Select()
        If is_Dirty Then
            Dim x = MsgBox("Υπάρχουν αλλαγές που δεν είναι αποθηκευμένες. Θέλετε να τις αποθηκεύσετε;", vbYesNoCancel, "Αποθήκευση")

            If x = vbYes Then
                SaveChanges()
            ElseIf x = vbCancel Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks the same question as on closing but has no cancel path: Cancel behaves like No, and the
    ''' caller goes on to reload or switch tabs. Callers check is_Dirty first; the inner check also
    ''' catches a cell edit that only commits when focus moves to the button.
    ''' </summary>
    Private Sub checkIfSaveNeeded()
        btnSave.Select()
        If is_Dirty Then
            Dim x = MsgBox("Υπάρχουν αλλαγές που δεν είναι αποθηκευμένες. Θέλετε να τις αποθηκεύσετε;", vbYesNoCancel, "Αποθήκευση")

            If x = vbYes Then
                SaveChanges()
            End If
        End If
    End Sub
    ''' <summary>
    ''' One handler serves all three tab pages. It runs when a page is shown or hidden, and only the
    ''' showing event does work. sender is used late-bound, which needs Option Strict off.
    ''' </summary>
    Private Sub TabPagex_VisibleChanged(sender As Object, e As EventArgs) Handles TabPage3.VisibleChanged, TabPage2.VisibleChanged, TabPage1.VisibleChanged
        If is_Dirty AndAlso sender.Visible Then
            checkIfSaveNeeded()
        End If

        Select Case sender.Name
            Case "TabPage2"
                If sender.visible Then
                    Dim anyOptionChecked As Boolean = False
                    ' Only radio buttons placed directly on TabPage2 are examined. If none is
                    ' selected, rbDay is selected, and its CheckedChanged handler draws the chart;
                    ' when one is already selected the chart is left as it was drawn.
                    For Each con As Control In TabPage2.Controls
                        If TypeOf con Is RadioButton Then
                            Dim r As RadioButton = TryCast(con, RadioButton)
                            anyOptionChecked = anyOptionChecked Or r.Checked
                        End If
                    Next
                    If Not anyOptionChecked Then
                        rbDay.Checked = True
                    End If
                    ' The summary labels are recomputed every time the page is shown.
                    loadGeneralSinola()
                End If
            Case "TabPage3"

                If sender.visible Then
                    LoadDetails()
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Fills the summary labels from cached tables: absence rows, teaching periods missed,
    ''' substitutions assigned, substitutions still available, and straight-line projections to the
    ''' end of the year. Each cache is filled on first use, when it is Nothing.
    ''' </summary>
    Private Sub loadGeneralSinola()
        If IsNothing(AbscentTeachers_) Then CopyTableAbscentTeachers_()

        '#############################################################
        'Get all List Of ALL absent teachers today
        '#############################################################

        Dim abschoolStudents As List(Of Object) = (From st In Students_ Select st("Class")).ToList
        ' Absence rows whose FullName is one of the Students.Class values are left out, matching
        ' the SQL filter used elsewhere. The count is of rows, not of distinct teachers.
        Dim tempAbsTeachers As List(Of DataRow) = (From at In AbscentTeachers_ Where Not abschoolStudents.Contains(at("FullName")) Select at).ToList
        lblTotalAtoma.Text = tempAbsTeachers.Count


        '#############################################################
        'Get Total Teaching Periods Of The Day
        '#############################################################
        Dim dt As New DataTable

        dt.Columns.Add("FullName", Type.GetType("System.String"))
        dt.Columns.Add("AbDate", Type.GetType("System.DateTime"))
        dt.Columns.Add("Period", Type.GetType("System.Int32"))
        dt.Columns.Add("TmSynd", Type.GetType("System.String"))
        dt.Columns.Add("Room", Type.GetType("System.String"))


        For Each dr As DataRow In tempAbsTeachers

            ' Unpivots each absence row into eight period rows. Columns 3/4, 5/6 … 17/18 hold the
            ' entry and room for periods 1 to 8, because (i - 1) / 2 maps i = 3 to 1 and i = 17 to
            ' 8.
            For i = 3 To 17 Step 2
                Dim drNew As DataRow = dt.NewRow
                drNew("FullName") = dr("FullName")
                drNew("AbDate") = dr("AbDate")
                drNew("Period") = (i - 1) / 2
                drNew("TmSynd") = dr(i)
                drNew("Room") = dr(i + 1)
                dt.Rows.Add(drNew)

            Next
        Next

        ' A period counts as missed when its entry text is not empty.
        Dim absTeachersTotalPeriods As List(Of DataRow) = (From at In dt Where at("TmSynd") <> "" Select at).ToList
        lblTotalPeriods.Text = absTeachersTotalPeriods.Count


        '#############################################################
        'Get Substitutes Taken by 
        '#############################################################
        If IsNothing(Substitutes_) Then CopyTableSubstitutes_()

        Dim EXOBD As String = getExoBD()

        ' A substitution counts when its FullName differs from the name getExoBD returns and does
        ' not contain " Αντί ".
        Dim SubstitutedExoBD As List(Of DataRow) = (From s In Substitutes_ Where s("FullName") <> EXOBD And Not s("FullName").ToString.Contains(" Αντί ") Select s).ToList
        lblSubsAssigned.Text = SubstitutedExoBD.Count

        '#############################################################
        'How many Substitutes left for semester!
        '#############################################################

        If IsNothing(Teachers_) Then CopyTableTeachers_()

        ' Only teachers with NoSubs false contribute. TotSub is summed as a one-off amount;
        ' TPforSub and TPforSub2 are summed as weekly amounts for semesters A and B.
        Dim NonSubsTe = (From t In Teachers_ Where Not t("NoSubs") Select New With {.TotSub = t("TotSub"), .TPforSub = t("TPforSub"), .TPforSub2 = t("TPforSub2")}).ToList

        Dim All_Weekly_Subs = 0
        Dim Weekly_Av_Subs_Per_Week_A = 0
        Dim Weekly_Av_Subs_Per_Week_B = 0

        For Each row In NonSubsTe
            All_Weekly_Subs += row.TotSub
            Weekly_Av_Subs_Per_Week_A += row.TPforSub
            Weekly_Av_Subs_Per_Week_B += row.TPforSub2
        Next

        ' Reloads the semester dates before the keys below are read.
        LoadNewSemestersDic()

        Dim A_Start As Date = SemestersDic.Item("A_Start")
        Dim A_End As Date = SemestersDic.Item("A_End")
        Dim B_Start As Date = SemestersDic.Item("B_Start")
        Dim B_End As Date = SemestersDic.Item("B_End")

        Dim Christmas_Start As Date = SemestersDic.Item("Christmas_Start")
        Dim Christmas_End As Date = SemestersDic.Item("Christmas_End")

        Dim Total_Weeks_A As Integer
        Dim Total_Weeks_B As Integer

        Dim today As Date = GetDateTimeFromSQLServer()

        ' DateDiff with "w" counts whole seven-day spans. Example: a semester 130 days long gives
        ' 18, and subtracting 2 leaves 16 weeks.
        Total_Weeks_A = DateDiff("w", A_Start, A_End) - 2 ' Full Semester A (including Christmas holidays) - first and last week, because it doesn't account for exams
        Total_Weeks_B = DateDiff("w", B_Start, B_End) - 2 ' Full Semester B (including Easter holidays) - first and last week, because it doesn't account for exams
        ' Substitutions still available = one-off totals + each weekly amount × its semester's
        ' weeks − substitutions already assigned. Example: 30 + 5 × 16 + 4 × 15 − 40 = 130.
        lblSubsLeft.Text = All_Weekly_Subs + (Weekly_Av_Subs_Per_Week_A * Total_Weeks_A) + (Weekly_Av_Subs_Per_Week_B * Total_Weeks_B) - SubstitutedExoBD.Count

        ' Elapsed weeks are adjusted for the Christmas break. After the break ends, two weeks are
        ' taken off; during it, the count is frozen at the weeks up to its start. The two
        ' conditions can never both hold.
        Dim Weeks_Passed_A As Integer = DateDiff("w", A_Start, today) ' Elapsed Weeks of Semester A

        If today > Christmas_End Then
            Weeks_Passed_A -= 2
        End If

        If today >= Christmas_Start And today <= Christmas_End Then
            Weeks_Passed_A = DateDiff("w", A_Start, Christmas_Start)
        End If

        ' Weeks left in the whole year, across both semesters, minus the weeks already elapsed.
        Dim Remaining_Weeks_A As Integer = Total_Weeks_A + Total_Weeks_B - Weeks_Passed_A
        Remaining_Weeks_A -= 4 ' NOT counting the Winter and Spring Vacation, because it doesn't account for exams

        ' Each projection extends the rate so far: count ÷ weeks elapsed × weeks left, converted
        ' to Integer. Example: 50 periods in 10 weeks with 20 weeks left projects 100, shown as
        ' "(50) + 100". When no week has passed, the projection is 0.
        Dim Projection_TotalPeriods As Integer = If(Weeks_Passed_A <> 0, (absTeachersTotalPeriods.Count / Weeks_Passed_A) * Remaining_Weeks_A, 0)
        Dim Projection_Subs_Assigned As Integer = If(Weeks_Passed_A <> 0, (SubstitutedExoBD.Count / Weeks_Passed_A) * Remaining_Weeks_A, 0)

        lblTotalPeriods_Projection.Text = "(" & absTeachersTotalPeriods.Count & ") + " & Projection_TotalPeriods
        lblSubsAssigned_Projection.Text = "(" & SubstitutedExoBD.Count & ") + " & Projection_Subs_Assigned

    End Sub

    ''' <summary>
    ''' Returns the Sub_ExoBD setting, or the built-in default when that setting is null. It reads
    ''' the first Settings row, so the Settings table must have at least one row.
    ''' </summary>
    Private Function getExoBD() As Object
        Dim EXOBD As String = "ΕΞΩ Β.Δ."
        Dim sqlstr As String = "SELECT Sub_ExoBD FROM Settings"

        Dim sDT As DataTable = RunSqlAccessR(sqlstr, -10, 0)
        If Not IsDBNull(sDT.Rows(0)("Sub_ExoBD")) Then EXOBD = sDT.Rows(0)("Sub_ExoBD")
        Return EXOBD
    End Function


    ''' <summary>
    ''' Builds the per-teacher summary grid: one column per reason text, a column for absences
    ''' without a stored reason, total absences and the number of full-day records. Three whole
    ''' tables are queried once and matched in memory for each teacher.
    ''' </summary>
    Private Sub LoadDetails()
        '#############################################################
        'Get Total Teaching Periods Of The Day
        '#############################################################
        Dim sqlstr = "SELECT [FullName],[TotSub],[TPforSub],[NoSubs],[TPforSub2]" & _
           "FROM [teachers]" & _
           "ORDER BY FullName"
        Dim TeachersDT As DataTable = RunSqlAccessR(sqlstr, -10, 0)

        ' Absences whose name is a class in Students or a choice in StudentChoices are excluded,
        ' so only teacher absences are counted here.
        sqlstr = "SELECT [FullName],[AbDate]" & _
                  "FROM [AbscentTeachers] " & _
                  "WHERE FullName NOT IN (SELECT Class FROM Students UNION SELECT Choice FROM StudentChoices) " & _
                  "ORDER BY FullName"
        Dim AbscentTeachersDT As DataTable = RunSqlAccessR(sqlstr, -10, 0)

        sqlstr = "SELECT [AbDate],[FullName],[FullPart],[reason],[comments]" & _
                 "FROM [Substitutes_Reasons]"
        Dim SubstitutesReasonsDT As DataTable = RunSqlAccessR(sqlstr, -10, 0)

        Dim dgvDetailsDT As New DataTable
        dgvDetailsDT.Columns.Add("Όνοματεπώνυμο", Type.GetType("System.String"))
        ' Each dictionary entry becomes an Int32 column named by its text, and an entry with empty
        ' text becomes the "Χωρίς Αιτιολογία" column. DataTable column names must be unique, so
        ' reason texts must differ from each other and from the other column names. The no-reason
        ' count written below needs an empty-text entry so that this column exists.
        For Each kv In AbsentTeachersReasonsDic
            Dim ColName As String = "Χωρίς Αιτιολογία"
            If kv.Value <> "" Then ColName = kv.Value
            dgvDetailsDT.Columns.Add(ColName, Type.GetType("System.Int32"))
        Next
        dgvDetailsDT.Columns.Add("Σύνολο", Type.GetType("System.Int32"))
        dgvDetailsDT.Columns.Add("Όλη τη Μέρα", Type.GetType("System.Int32"))

        For Each t_r As DataRow In TeachersDT.Rows
            Dim dgv_Details_NewRow As DataRow = dgvDetailsDT.NewRow
            dgv_Details_NewRow("Όνοματεπώνυμο") = t_r("FullName")
            Dim FullWithoutReasons As Integer = 0
            ' Reason counts are subtracted from the teacher's absence total to give the no-reason
            ' count. Example: 6 absences with 2 rows of one reason and 1 row of another leave 6 −
            ' 3 = 3. Rows carrying the empty-text entry's key are not subtracted, so they stay in
            ' the no-reason figure.
            For Each kv In AbsentTeachersReasonsDic
                Dim ColName As String = "Χωρίς Αιτιολογία"
                If kv.Value <> "" Then
                    ColName = kv.Value
                    Dim s_r_reason = Aggregate s_r In SubstitutesReasonsDT Where s_r("FullName") = t_r("FullName") And s_r("reason") = kv.Key Into Count
                    dgv_Details_NewRow(ColName) = s_r_reason
                    FullWithoutReasons -= s_r_reason
                End If
            Next
            Dim A_t = Aggregate at_r In AbscentTeachersDT Where at_r("FullName") = t_r("FullName") Into Count
            FullWithoutReasons += A_t
            dgv_Details_NewRow("Χωρίς Αιτιολογία") = FullWithoutReasons

            dgv_Details_NewRow("Σύνολο") = A_t

            ' Counts this teacher's reason rows with FullPart true, across all dates.
            Dim s_r_full = Aggregate s_r In SubstitutesReasonsDT Where s_r("FullName") = t_r("FullName") And s_r("FullPart") Into Count
            dgv_Details_NewRow("Όλη τη Μέρα") = s_r_full

            dgvDetailsDT.Rows.Add(dgv_Details_NewRow)
        Next


        dgvDetails.DataSource = dgvDetailsDT

        ' Minimum widths are set after binding, once the columns exist.
        For Each col As DataGridViewColumn In dgvDetails.Columns
            col.MinimumWidth = 100
        Next

        dgvDetails.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCellsExceptHeader

    End Sub

    ''' <summary>
    ''' Draws the absence chart for whichever radio button is selected: by weekday, by month, by
    ''' week of year or by day of year. Every mode reads the same query, which excludes Students
    ''' classes and StudentChoices choices, and each mode clears the series and rebuilds it.
    ''' </summary>
    Private Sub CreateChart()
        Dim dDaysCount(4) As Double
        Dim sDaysNames() As String = {"Δευτέρα", "Τρίτη", "Τετάρτη", "Πέμπτη", "Παρασκευή"}
        Dim sqlstr As String
        sqlstr = "SELECT [FullName],[AbDate]" & _
                 "FROM [AbscentTeachers] " & _
                 "WHERE FullName NOT IN (SELECT Class FROM Students UNION SELECT Choice FROM StudentChoices)"


        Dim AbscentTeachersDT As DataTable = RunSqlAccessR(sqlstr, -10, 0)
        If rbDay.Checked Then
            For Each row As DataRow In AbscentTeachersDT.Rows
                ' The weekday name is matched against the five names. A date whose name matches
                ' none of them keeps index 0 and is counted under the first name.
                Dim abDay As String = GetDayNameByDate(row("AbDate"))
                Dim index As Integer = 0
                For i As Integer = 0 To sDaysNames.Length - 1
                    If abDay = sDaysNames(i) Then
                        index = i
                        Exit For
                    End If
                Next
                dDaysCount(index) += 1
            Next

            Chart1.Series.Clear()
            Chart1.Series.Add("Αρ. Απόντων")

            For i As Integer = 0 To 4
                Chart1.Series("Αρ. Απόντων").Points.AddXY(sDaysNames(i), dDaysCount(i))
            Next
            Chart1.ChartAreas(0).AxisX.Interval = 1
            Chart1.Series("Αρ. Απόντων").IsValueShownAsLabel = True
        End If
        If rbMonth.Checked Then
            Chart1.Series.Clear()
            Chart1.Series.Add("Αρ. Απόντων")
            ' Twelve monthly buckets are indexed by month − 1. Only September–December and then
            ' January–June are plotted, so July and August absences are counted but not shown.
            ReDim dDaysCount(11)
            sDaysNames = {"Ιαν", "Φεβ", "Μάρ", "Απρ", "Μάι", "Ιούν", "Ιούλ", "Αύγ", "Σεπ", "Οκτ", "Νοέ", "Δεκ"}
            For Each row As DataRow In AbscentTeachersDT.Rows
                Dim abMonth As Integer = CDate(row("AbDate")).Month
                dDaysCount(abMonth - 1) += 1
            Next

            For i As Integer = 8 To 11
                Chart1.Series("Αρ. Απόντων").Points.AddXY(sDaysNames(i), dDaysCount(i))
            Next
            For i As Integer = 0 To 5
                Chart1.Series("Αρ. Απόντων").Points.AddXY(sDaysNames(i), dDaysCount(i))
            Next

            Chart1.ChartAreas(0).AxisX.Interval = 1
            Chart1.Series("Αρ. Απόντων").IsValueShownAsLabel = True
        End If
        If rbWeek.Checked Then
            Chart1.Series.Clear()
            Chart1.Series.Add("Αρ. Απόντων")
            sDaysNames = Nothing
            ReDim dDaysCount(11)

            For Each row As DataRow In AbscentTeachersDT.Rows
                ' The week number uses the current culture's calendar and week rule, with Monday
                ' as the first day. Both arrays grow with ReDim Preserve to fit the highest week
                ' seen; the index is week − 1 and the label is the week number.
                Dim abWeek As Integer = DateTimeFormatInfo.CurrentInfo.Calendar.GetWeekOfYear(CDate(row("AbDate")), DateTimeFormatInfo.CurrentInfo.CalendarWeekRule, DayOfWeek.Monday)
                If IsNothing(sDaysNames) OrElse sDaysNames.Length <= abWeek - 1 Then
                    ReDim Preserve sDaysNames(abWeek - 1)
                End If
                sDaysNames(abWeek - 1) = abWeek
                If IsNothing(dDaysCount) OrElse dDaysCount.Length <= abWeek - 1 Then
                    ReDim Preserve dDaysCount(abWeek - 1)
                End If
                dDaysCount(abWeek - 1) += 1

            Next

            ' Points are added from index firstWeekOfYear to the end, then from 0 up to
            ' firstWeekOfYear − 1, so the weeks around the start of semester A come before the
            ' early-year weeks. The arrays are extended first so both loops stay in range, and
            ' missing labels get the week number i + 1.
            Dim firstWeekOfYear As Integer = DateTimeFormatInfo.CurrentInfo.Calendar.GetWeekOfYear(SemestersDic("A_Start"), DateTimeFormatInfo.CurrentInfo.CalendarWeekRule, DayOfWeek.Monday)
            If IsNothing(sDaysNames) OrElse sDaysNames.Length < firstWeekOfYear Then ReDim Preserve sDaysNames(firstWeekOfYear - 1)
            If dDaysCount.Length < firstWeekOfYear Then ReDim Preserve dDaysCount(firstWeekOfYear - 1)
            For i As Integer = firstWeekOfYear To sDaysNames.Length - 1
                If IsNothing(sDaysNames(i)) Then sDaysNames(i) = i + 1
                If IsNothing(dDaysCount(i)) Then dDaysCount(i) = 0
                Chart1.Series("Αρ. Απόντων").Points.AddXY(sDaysNames(i), dDaysCount(i))
            Next
            For i As Integer = 0 To firstWeekOfYear - 1
                If IsNothing(sDaysNames(i)) Then sDaysNames(i) = i + 1
                If IsNothing(dDaysCount(i)) Then dDaysCount(i) = 0
                Chart1.Series("Αρ. Απόντων").Points.AddXY(sDaysNames(i), dDaysCount(i))
            Next

            Chart1.ChartAreas(0).AxisX.Interval = 1
            Chart1.Series("Αρ. Απόντων").IsValueShownAsLabel = True
        End If
        If rbdDay.Checked Then
            Chart1.Series.Clear()
            Chart1.Series.Add("Αρ. Απόντων")
            sDaysNames = Nothing
            ReDim dDaysCount(11)
            For Each row As DataRow In AbscentTeachersDT.Rows
                ' Uses the same scheme as the week view, indexed by day of year instead of week,
                ' with an axis label every ten points.
                Dim abday As Integer = DateTimeFormatInfo.CurrentInfo.Calendar.GetDayOfYear(CDate(row("AbDate")))
                If IsNothing(sDaysNames) OrElse sDaysNames.Length <= abday - 1 Then
                    ReDim Preserve sDaysNames(abday - 1)
                End If
                sDaysNames(abday - 1) = abday
                If IsNothing(dDaysCount) OrElse dDaysCount.Length <= abday - 1 Then
                    ReDim Preserve dDaysCount(abday - 1)
                End If
                dDaysCount(abday - 1) += 1


            Next
            Dim firstDayOfYear As Integer = DateTimeFormatInfo.CurrentInfo.Calendar.GetDayOfYear(SemestersDic("A_Start"))
            If IsNothing(sDaysNames) OrElse sDaysNames.Length < firstDayOfYear Then ReDim Preserve sDaysNames(firstDayOfYear - 1)
            If dDaysCount.Length < firstDayOfYear Then ReDim Preserve dDaysCount(firstDayOfYear - 1)
            For i As Integer = firstDayOfYear To sDaysNames.Length - 1
                If IsNothing(sDaysNames(i)) Then sDaysNames(i) = i + 1
                If IsNothing(dDaysCount(i)) Then dDaysCount(i) = 0
                Chart1.Series("Αρ. Απόντων").Points.AddXY(sDaysNames(i), dDaysCount(i))
            Next
            For i As Integer = 0 To firstDayOfYear - 1
                If IsNothing(sDaysNames(i)) Then sDaysNames(i) = i + 1
                If IsNothing(dDaysCount(i)) Then dDaysCount(i) = 0
                Chart1.Series("Αρ. Απόντων").Points.AddXY(sDaysNames(i), dDaysCount(i))
            Next
            Chart1.ChartAreas(0).AxisX.Interval = 10
        End If
    End Sub

    ''' <summary>
    ''' Lists every absence of the selected teacher by date, with the stored full-day flag, reason
    ''' text and comments. The grid is cleared first, so it stays empty when there is no current
    ''' cell.
    ''' </summary>
    Private Sub dgvDetails_SelectionChanged(sender As Object, e As EventArgs) Handles dgvDetails.SelectionChanged
        dgvDetails_PerTeacher.DataSource = Nothing
        If Not IsNothing(dgvDetails.CurrentCell) Then
            Dim currRow As DataGridViewRow = dgvDetails.CurrentCell.OwningRow
            Dim tname As String = currRow.Cells("Όνοματεπώνυμο").Value

            Dim sqlstr = "SELECT [FullName],[AbDate]" & _
                    "FROM [AbscentTeachers] " & _
                    "WHERE FullName ='" & Replace(tname, "'", "''") & "' " & _
                    "ORDER BY AbDate"
            Dim AbscentTeachersDT As DataTable = RunSqlAccessR(sqlstr, -10, 0)

            sqlstr = "SELECT [AbDate],[FullName],[FullPart],[reason],[comments]" & _
                 "FROM [Substitutes_Reasons] " & _
                 "WHERE FullName ='" & Replace(tname, "'", "''") & "'"
            Dim SubstitutesReasonsDT As DataTable = RunSqlAccessR(sqlstr, -10, 0)

            Dim dgvDetails_TeacherDT As New DataTable
            dgvDetails_TeacherDT.Columns.Add("Ημερομηνία", Type.GetType("System.DateTime"))
            dgvDetails_TeacherDT.Columns.Add("Όλη τη Μέρα", Type.GetType("System.Boolean"))
            dgvDetails_TeacherDT.Columns.Add("Αιτιολογία", Type.GetType("System.String"))
            dgvDetails_TeacherDT.Columns.Add("Σχόλια", Type.GetType("System.String"))

            For Each at_r As DataRow In AbscentTeachersDT.Rows

                Dim dgv_Details_NewRow As DataRow = dgvDetails_TeacherDT.NewRow
                dgv_Details_NewRow("Ημερομηνία") = at_r("AbDate")


                ' Reason rows are matched on both name and date; if several match, only the first
                ' is used. Without a match, the row keeps False and empty texts.
                Dim s_r As List(Of DataRow) = (From s_r1 In SubstitutesReasonsDT Where s_r1("FullName") = at_r("FullName") And s_r1("AbDate") = at_r("AbDate") Select s_r1).ToList
                dgv_Details_NewRow("Όλη τη Μέρα") = False
                dgv_Details_NewRow("Αιτιολογία") = ""
                dgv_Details_NewRow("Σχόλια") = ""

                If s_r.Count > 0 Then
                    Dim fullPart As Boolean = s_r.FirstOrDefault()("FullPart")
                    Dim curStr As String = ""
                    Dim currint As Integer = s_r.FirstOrDefault()("reason")
                    ' A reason key missing from AbsentTeachersReasonsDic shows as empty text.
                    If AbsentTeachersReasonsDic.ContainsKey(currint) Then curStr = AbsentTeachersReasonsDic(currint)
                    Dim Comments As String = s_r.FirstOrDefault()("comments")
                    dgv_Details_NewRow("Όλη τη Μέρα") = fullPart
                    dgv_Details_NewRow("Αιτιολογία") = curStr
                    dgv_Details_NewRow("Σχόλια") = Comments
                End If
                dgvDetails_TeacherDT.Rows.Add(dgv_Details_NewRow)
            Next

            dgvDetails_PerTeacher.DataSource = dgvDetails_TeacherDT


            dgvDetails_PerTeacher.Columns("Ημερομηνία").DefaultCellStyle.Format = "dd/MM/yyyy - dddd"


            For Each col As DataGridViewColumn In dgvDetails_PerTeacher.Columns
                col.MinimumWidth = 100
            Next

            dgvDetails_PerTeacher.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        End If

    End Sub

    ''' <summary>
    ''' Any of the four radio buttons changing redraws the chart. The button being unchecked also
    ''' raises the event, so one switch draws the chart twice.
    ''' </summary>
    Private Sub rbDay_CheckedChanged(sender As Object, e As EventArgs) Handles rbdDay.CheckedChanged, rbWeek.CheckedChanged, rbMonth.CheckedChanged, rbDay.CheckedChanged
        Cursor = Cursors.WaitCursor
        CreateChart()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Resets the paging state before a new print run.
    ''' </summary>
    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        NextPage = False
        CurrRecord = 0
        CurrPage = 1
        LastRec = 0

        PrintSubstitutes_Reasons()

    End Sub

    ''' <summary>
    ''' Builds a fresh PrintDocument for each run. BeginPrint resets CurrRecord to 0, so each
    ''' preview render or print starts at the first row even after an earlier pass paged through.
    ''' Margins are in hundredths of an inch.
    ''' </summary>
    Public Sub PrintSubstitutes_Reasons()
        Dim PrintDocument3 As New Printing.PrintDocument

        AddHandler PrintDocument3.PrintPage, AddressOf Me.PrintDocument3_PrintPage
        AddHandler PrintDocument3.BeginPrint, Sub() CurrRecord = 0

        Dim PrintDialog3 As New PrintDialog
        With PrintDocument3
            .DefaultPageSettings.Landscape = False   'True <-> False για οριζόντια <-> κατακόρυφη εκτύπωση, αντίστοιχα
            .DefaultPageSettings.Margins.Left = 54
            .DefaultPageSettings.Margins.Right = 54
            .DefaultPageSettings.Margins.Top = 50
            .DefaultPageSettings.Margins.Bottom = 50
            PrintDialog3.Document = PrintDocument3
            'Εμφανίζει το dialog για να επιλέξει ο χρήστης εκτυπωτή ή preview
            Dim DialogResult As DialogResult = PrintDialog3.ShowDialog()

            ' Any result other than OK, including cancelling the dialog, opens the preview instead
            ' of printing. On OK, the first A4 size the printer lists is chosen; if it lists none,
            ' the default paper is kept.
            If DialogResult = Windows.Forms.DialogResult.OK Then
                'ρυθμίζει το μέγεθος χαρτιού (Α4)
                For i = 0 To .DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
                    If .DefaultPageSettings.PrinterSettings.PaperSizes.Item(i).Kind = Printing.PaperKind.A4 Then
                        .DefaultPageSettings.PaperSize = .DefaultPageSettings.PrinterSettings.PaperSizes.Item(i)
                        Exit For
                    End If
                Next i
                'αν επιλέξει εκτύπωση προχωράει στην εκτύπωση της έκθεσης
                .Print()
            Else
                'αν επιλέξει preview δημιουργεί το dialog και του δίνει σαν document τον εκτυπωτή
                Dim PrintPreviewDialog3 As New PrintPreviewDialog
                PrintPreviewDialog3.Document = PrintDocument3
                'εμφανίζει το preview
                PrintPreviewDialog3.ShowDialog()
            End If
        End With

    End Sub


    ''' <summary>
    ''' Draws one page. The school header, title, date line and column headings go on every page,
    ''' followed by data rows from CurrRecord until the page is full. When a row does not fit, its
    ''' index is stored in CurrRecord and HasMorePages is set, so the next call resumes there. The
    ''' data are reloaded and re-sorted for every page from the date picker's value.
    ''' </summary>
    Public Sub PrintDocument3_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim PosLeft As Single = e.MarginBounds.Left ' Position left
        Dim PosUp As Single = e.MarginBounds.Top ' Position up
        Dim LineNum As Integer = 1 'metavlhth pou kratta ton arithmo grammhs gia na kanei thn swsth apostash
        Dim Font_Size As Integer = 8 'Μεταβλητή στην οποία αποθηκεύουμε το μέγεθος των γραμμάτων που θα εκτυπωθούν
        Dim Font_Style As String = "Arial" 'Μεταβλητή στην οποία αποθηκεύουμε το στιλ των γραμμάτων που θα εκτυπωθούν
        Dim myfont1 As FontStyle = FontStyle.Bold  'το στιλ των γραμμάτων που θέλω (αναλόγως αν δεν την ενεργοποιήσει σε bold ή οτιδήποτε άλλο)
        Dim myfont2 As FontStyle = FontStyle.Regular    'το στιλ των γραμμάτων που θέλω (αναλόγως αν δεν την ενεργοποιήσει σε bold ή οτιδήποτε άλλο)
        Dim myfont3 As FontStyle = FontStyle.Bold Or FontStyle.Underline    'το στιλ των γραμμάτων που θέλω (αναλόγως αν δεν την ενεργοποιήσει σε bold ή οτιδήποτε άλλο)

        Dim sFormat As New StringFormat(StringFormatFlags.LineLimit)
        Dim ssDT As New DataTable ' Data Table που θα φορτώνεται με τις εγγραφές που θα εκτυπωθούν ανα σελίδα
        Dim MyCourierNew8 As Font = New System.Drawing.Font(Font_Style, Font_Size, myfont2)
        Dim MyfontArial10 As Font = New System.Drawing.Font(Font_Style, 10, myfont2)
        Dim MyfontArial10Bold As Font = New System.Drawing.Font(Font_Style, 10, myfont1)
        Dim MyfontArial8B As Font = New System.Drawing.Font(Font_Style, Font_Size, myfont1)
        Dim MyfontArial8Bu As Font = New System.Drawing.Font(Font_Style, Font_Size, myfont1)
        Dim MyfontArial14Bo As Font = New System.Drawing.Font(Font_Style, 14, myfont1)
        Dim MyBrush As Brush = Brushes.Black ' Ορισμός Χρώματος 
        sFormat.LineAlignment = StringAlignment.Center
        sFormat.Trimming = StringTrimming.EllipsisCharacter

        Dim currTableRecord As System.Drawing.RectangleF

        ' School name and year come from the cached Settings_ rows. Only the first row is used,
        ' and at least one must exist.
        Dim school_info = From Settings In Settings_ Select New With {Key .SchoolName = Settings("SchoolName"), Key .SchoolYear = Settings("SchoolYear")}
        ssDT = New DataTable
        ssDT.Columns.Add("SchoolName", Type.GetType("System.String"))
        ssDT.Columns.Add("SchoolYear", Type.GetType("System.String"))

        For Each t In school_info
            Dim dr As DataRow = ssDT.NewRow()
            dr("SchoolName") = t.SchoolName
            dr("SchoolYear") = t.SchoolYear

            ssDT.Rows.Add(dr)
        Next

        ' Without a school name, a message box is shown and the page stays blank. HasMorePages
        ' remains false, so printing ends.
        If IsDBNull(ssDT.Rows(0)("SchoolName")) Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbNewLine & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            Exit Sub
        End If

        sFormat.Alignment = StringAlignment.Near
        Dim AllStrSize As SizeF
        AllStrSize = e.Graphics.MeasureString(ssDT.Rows(0)("SchoolName"), MyfontArial10)
        currTableRecord = New RectangleF(PosLeft, PosUp - 25, AllStrSize.Width, AllStrSize.Height)
        e.Graphics.DrawString(ssDT.Rows(0)("SchoolName"), MyfontArial10, MyBrush, currTableRecord, sFormat)
        PosLeft += currTableRecord.Width
        sFormat.Alignment = StringAlignment.Far
        AllStrSize = e.Graphics.MeasureString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & ssDT.Rows(0)("SchoolYear"), MyfontArial10)

        ' Right-aligns the year against the right margin, on the same line as the name, 25 units
        ' above the top margin.
        currTableRecord = New RectangleF(e.MarginBounds.Left + e.MarginBounds.Width - AllStrSize.Width, PosUp - 25, AllStrSize.Width, AllStrSize.Height)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & ssDT.Rows(0)("SchoolYear"), MyfontArial10, MyBrush, currTableRecord, sFormat)
        PosLeft += currTableRecord.Width
        ' Moves down by the header height minus half the current offset, then clamps to the top
        ' margin. Example: top 50 and height 16 give 50 + 16 − 25 = 41, which is raised to 50, so
        ' the title normally starts at the top margin.
        PosUp += currTableRecord.Height - PosUp / 2
        PosUp = Math.Max(PosUp, e.MarginBounds.Top)

        PosLeft = e.MarginBounds.Left
        sFormat.Alignment = StringAlignment.Center
        ' The title is measured with the margin width as its limit, so a wrapped title gets the
        ' height of all its lines.
        AllStrSize = e.Graphics.MeasureString("ΚΑΤΑΛΟΓΟΣ ΕΚΠΑΙΔΕΥΤΙΚΩΝ ΠΟΥ ΣΗΜΕΙΩΘΗΚΑΝ ΣΤΟ ΔΕΛΤΙΟ ΑΝΑΠΛΗΡΩΣΕΩΝ / ΑΛΛΑΓΩΝ ΚΑΘΗΓΗΤΩΝ", MyfontArial10Bold, e.MarginBounds.Width)
        currTableRecord = New RectangleF(PosLeft, PosUp, e.MarginBounds.Width, AllStrSize.Height)
        e.Graphics.DrawString("ΚΑΤΑΛΟΓΟΣ ΕΚΠΑΙΔΕΥΤΙΚΩΝ ΠΟΥ ΣΗΜΕΙΩΘΗΚΑΝ ΣΤΟ ΔΕΛΤΙΟ ΑΝΑΠΛΗΡΩΣΕΩΝ / ΑΛΛΑΓΩΝ ΚΑΘΗΓΗΤΩΝ", MyfontArial10Bold, MyBrush, currTableRecord, sFormat)
        PosLeft += currTableRecord.Width
        PosUp += currTableRecord.Height
        Dim onDate As Date = dtpSelectAbsentDate.Value
        PosLeft = e.MarginBounds.Left
        sFormat.Alignment = StringAlignment.Near
        currTableRecord = New RectangleF(PosLeft, PosUp, e.MarginBounds.Width, 40)
        Dim onDay = GetDayNameByDate(onDate)

        e.Graphics.DrawString("ΗΜΕΡΟΜΗΝΙΑ: " & GetDayNameByDate(onDate) & ", " & onDate.ToString("dd/MM/yyyy"), MyfontArial8B, MyBrush, currTableRecord, sFormat)
        PosLeft += currTableRecord.Width
        PosUp += currTableRecord.Height

        Dim AbsentsByDateDT As DataTable = New DataTable
        AbsentsByDateDT = LoadAbsentsReasonsPerDate(onDate)
        ' Sorted full-day first, then by reason key, then by name. ToTable turns the sorted view
        ' into the row order that the paging index counts through.
        AbsentsByDateDT.DefaultView.Sort = "Όλη Μέρα DESC, Αιτιολογία ASC, Όνομα Απόντα ASC"
        AbsentsByDateDT = AbsentsByDateDT.DefaultView.ToTable


        Dim NameWidth As Integer = 200
        Dim AllDayWidth As Integer = 80
        Dim ReasonWidth As Integer = 150
        ' Comments take whatever width the three fixed columns leave.
        Dim CommentsWidth As Integer = e.MarginBounds.Width - NameWidth - AllDayWidth - ReasonWidth
        Dim currCellHeight As Integer = 20

        PosLeft = e.MarginBounds.Left ' Θετω καινουργια σελιδα επομενως analamvanw to left thw margin sthn katharh e.marginbounds.left
        sFormat.Alignment = StringAlignment.Near ' Καθορίζω την στοίχηση του text Tider
        currTableRecord = New RectangleF(PosLeft, PosUp, NameWidth, currCellHeight)
        e.Graphics.DrawRectangle(Pens.Black, currTableRecord.X, currTableRecord.Y, currTableRecord.Width, currTableRecord.Height)
        e.Graphics.DrawString("Όνομα Απόντα", MyfontArial8B, MyBrush, currTableRecord, sFormat)
        PosLeft += currTableRecord.Width
        sFormat.Alignment = StringAlignment.Near ' Καθορίζω την στοίχηση του text Tider
        currTableRecord = New RectangleF(PosLeft, PosUp, AllDayWidth, currCellHeight)
        e.Graphics.DrawRectangle(Pens.Black, currTableRecord.X, currTableRecord.Y, currTableRecord.Width, currTableRecord.Height)
        e.Graphics.DrawString("Όλη Μέρα", MyfontArial8B, MyBrush, currTableRecord, sFormat)
        PosLeft += currTableRecord.Width
        sFormat.Alignment = StringAlignment.Near ' Καθορίζω την στοίχηση του text Tider
        currTableRecord = New RectangleF(PosLeft, PosUp, ReasonWidth, currCellHeight)
        e.Graphics.DrawRectangle(Pens.Black, currTableRecord.X, currTableRecord.Y, currTableRecord.Width, currTableRecord.Height)
        e.Graphics.DrawString("Αιτιολογία", MyfontArial8B, MyBrush, currTableRecord, sFormat)
        PosLeft += currTableRecord.Width
        sFormat.Alignment = StringAlignment.Near ' Καθορίζω την στοίχηση του text Tider
        currTableRecord = New RectangleF(PosLeft, PosUp, CommentsWidth, currCellHeight)
        e.Graphics.DrawRectangle(Pens.Black, currTableRecord.X, currTableRecord.Y, currTableRecord.Width, currTableRecord.Height)
        e.Graphics.DrawString("Σχόλια", MyfontArial8B, MyBrush, currTableRecord, sFormat)
        PosLeft += currTableRecord.Width
        PosUp += currTableRecord.Height


        Dim RowNum As Integer = -1
        For Each dr As DataRow In AbsentsByDateDT.Rows
            RowNum += 1
            ' Rows already printed on earlier pages are skipped.
            If RowNum < CurrRecord Then Continue For
            currCellHeight = 20
            ' The row height grows to fit the comments wrapped at their column width, with 20 as
            ' the minimum, and all four cells use that height.
            AllStrSize = e.Graphics.MeasureString(dr("Σχόλια").ToString, MyCourierNew8, CommentsWidth)
            currCellHeight = Math.Max(20, AllStrSize.Height)
            ' A page break is taken only for a row after the first one on this page. Every page
            ' therefore prints at least one row, and a row taller than the page cannot produce
            ' endless empty pages. Example: at PosUp 1040 with the bottom margin at 1050, a
            ' 20-high row moves to the next page.
            If RowNum > CurrRecord AndAlso PosUp + currCellHeight > e.MarginBounds.Bottom Then
                CurrRecord = RowNum
                e.HasMorePages = True
                Exit For
            End If

            PosLeft = e.MarginBounds.Left ' Θετω καινουργια σελιδα επομενως analamvanw to left thw margin sthn katharh e.marginbounds.left
            sFormat.Alignment = StringAlignment.Near ' Καθορίζω την στοίχηση του text Tider
            currTableRecord = New RectangleF(PosLeft, PosUp, NameWidth, currCellHeight)
            e.Graphics.DrawRectangle(Pens.Black, currTableRecord.X, currTableRecord.Y, currTableRecord.Width, currTableRecord.Height)
            e.Graphics.DrawString(dr("Όνομα Απόντα").ToString, MyCourierNew8, MyBrush, currTableRecord, sFormat)
            PosLeft += currTableRecord.Width

            ' A null full-day value prints as "Άγνωστο"; otherwise it prints "Ναι" or "Όχι".
            Dim fullDayStr As String = "Άγνωστο"
            If Not IsDBNull(dr("Όλη Μέρα")) Then
                If dr("Όλη Μέρα") Then
                    fullDayStr = "Ναι"
                Else
                    fullDayStr = "Όχι"
                End If
            End If
            sFormat.Alignment = StringAlignment.Near ' Καθορίζω την στοίχηση του text Tider
            currTableRecord = New RectangleF(PosLeft, PosUp, AllDayWidth, currCellHeight)
            e.Graphics.DrawRectangle(Pens.Black, currTableRecord.X, currTableRecord.Y, currTableRecord.Width, currTableRecord.Height)
            e.Graphics.DrawString(fullDayStr, MyCourierNew8, MyBrush, currTableRecord, sFormat)
            PosLeft += currTableRecord.Width


            ' Null reasons and keys missing from the dictionary both print as "Άγνωστο".
            Dim reasonstr As String = "Άγνωστο"
            If Not IsDBNull(dr("Αιτιολογία")) Then
                If AbsentTeachersReasonsDic.ContainsKey(dr("Αιτιολογία")) Then reasonstr = AbsentTeachersReasonsDic(dr("Αιτιολογία"))
            End If
            sFormat.Alignment = StringAlignment.Near ' Καθορίζω την στοίχηση του text Tider
            currTableRecord = New RectangleF(PosLeft, PosUp, ReasonWidth, currCellHeight)
            e.Graphics.DrawRectangle(Pens.Black, currTableRecord.X, currTableRecord.Y, currTableRecord.Width, currTableRecord.Height)
            e.Graphics.DrawString(reasonstr, MyCourierNew8, MyBrush, currTableRecord, sFormat)
            PosLeft += currTableRecord.Width

            sFormat.Alignment = StringAlignment.Near ' Καθορίζω την στοίχηση του text Tider
            currTableRecord = New RectangleF(PosLeft, PosUp, CommentsWidth, currCellHeight)
            e.Graphics.DrawRectangle(Pens.Black, currTableRecord.X, currTableRecord.Y, currTableRecord.Width, currTableRecord.Height)
            e.Graphics.DrawString(dr("Σχόλια").ToString, MyCourierNew8, MyBrush, currTableRecord, sFormat)
            PosLeft += currTableRecord.Width
            PosUp += currTableRecord.Height

        Next


    End Sub

End Class
