''' <summary>
''' Lets a user create, edit or copy an activity: a three-level category, a period range, one date
''' or a recurrence, and the students picked in a checkbox tree. On load the category lists, the
''' teacher list and the student tree are filled first. Only then are the controls set from the
''' cached Activities_ row (when ActivityID is nonzero) or from the _AMs and dt_ values. Saving
''' checks the inputs and expands the recurrence into a date list. It then checks the change against
''' recorded absences and tests, and writes the Activities row. It also rebuilds the
''' Activities_ActAM rows for every checked student and keeps the Activities_ cache in step with the
''' database. The three category combo boxes cascade from main to secondary to third name, and the
''' third name's value is the Activities_CategoryID stored as ActCategoryID.
''' </summary>
Public Class FrmAddActivity
    ''' <summary>
    ''' Zero means a new activity and nonzero the row to edit. An insert replaces it with the new
    ''' row's key, and LoadActivity sets it back to zero for a copy so that the save inserts.
    ''' </summary>
    Public ActivityID As Int32 = 0
    ''' <summary>
    ''' When True, LoadActivity fills the form from the existing row and then clears ActivityID, so
    ''' saving creates a new activity with the same contents.
    ''' </summary>
    Public CopyActivity As Boolean = False
    ''' <summary>
    ''' AM values whose student nodes are ticked on load; when this is not Nothing, dt_ also
    ''' replaces the picker date.
    ''' </summary>
    Public _AMs() As String
    ''' <summary>
    ''' Applied to dtpActDate only when _AMs is set, after the tree has been ticked.
    ''' </summary>
    Public dt_ As Date
    ''' <summary>
    ''' When not Nothing, one of three Greek keys picks a category triple that Load inserts if
    ''' missing and then selects; any other value leaves the three names as Nothing.
    ''' </summary>
    Public autoAddCovidActivity As String = Nothing

    ''' <summary>
    ''' Holds the new ActivityID after an insert; an edit leaves it at -1.
    ''' </summary>
    Public retLastRecID As Int32 = -1

    ''' <summary>
    ''' Returns "" for Nothing or DBNull; otherwise it doubles every single quote so the text can
    ''' sit inside a '...' SQL literal, e.g. O'Neil becomes O''Neil.
    ''' </summary>
    Private Function SqlText(ByVal value As Object) As String
        If IsNothing(value) OrElse IsDBNull(value) Then Return ""
        Return value.ToString().Replace("'", "''")
    End Function

    ''' <summary>
    ''' The order matters: the category lists and the student tree must exist before LoadActivity
    ''' and CheckOnLoad set combo texts and tick nodes, and ExpandNodes runs last so it can open the
    ''' parents of the nodes just ticked.
    ''' </summary>
    Private Sub FrmAddActivity_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        '20210222
        If dtpActDate.Value.ToString("yyyy/MM/dd") <> GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") Then
            'Helps when the PC time is wrong
            RemoveHandler dtpActDate.ValueChanged, AddressOf DtpActDate_ValueChanged
            ' The ValueChanged handler is detached around this assignment, so moving the picker to
            ' the server's date does not run DtpActDate_ValueChanged.
            dtpActDate.Value = GetDateTimeFromSQLServer()
            AddHandler dtpActDate.ValueChanged, AddressOf DtpActDate_ValueChanged
        End If


        ' Only the first Settings_ row is read; the days8 value is split on ';'.
        Dim d = From Settings In Settings_
                Select SchoolType = Settings.Item("SchoolType")
        Dim dt = From Settings In Settings_
                 Select days8 = Settings.Item("days8")
        Dim dtc As String() = Split(dt(0), ";")
        ' The Contains check keeps period 8 from being added twice when this code runs again from
        ' the date handler.
        If Not cbFromPer.Items.Contains(8) Then cbFromPer.Items.Add(8)
        If Not cbToPer.Items.Contains(8) Then cbToPer.Items.Add(8)


        ' Categories are loaded before the tree and before LoadActivity, which sets
        ' cbCategory.Text and relies on the list already being bound.
        LoadCategories()
        LoadTeachers()

        TreeViewFill()
        ' Only an existing activity, or one being copied, is read back into the controls.
        If ActivityID <> 0 Then LoadActivity()
        ' Ticking the passed AM values fires AfterCheck for each node, which mirrors the tick into
        ' the alphabetical branch and updates the student count.
        If Not IsNothing(_AMs) Then
            CheckOnLoad(_AMs)
            dtpActDate.Value = dt_
        End If
        ' Runs after all ticks so every checked student's class and grade nodes are opened.
        ExpandNodes()

        ' ddkInclude becomes True when the current TeacherName has at least one approved
        ' tblExtraDuties row of dtType 1, 16 or 13; the same test is repeated in
        ' chkIncludeInDDK_CheckedChanged.
        Dim ddkInclude As Boolean = False
        Dim sqlString As String = "SELECT * FROM tblExtraDuties WHERE dtApproved=1 AND dtTeacherName='" & SqlText(TeacherName) & "' AND (dtType=1 OR dtType=16 OR dtType=13)"
        Dim dt_1 As DataTable = RunSqlAccessR(sqlString)
        If dt_1.Rows.Count > 0 Then ddkInclude = True
        ' For such users, or when UserPrivilages() returns 0, the link to the category editor
        ' replaces Label10.
        If UserPrivilages() = 0 Or ddkInclude = True Then
            Label10.Visible = False
            LinkLabel1.Visible = True
        End If

        sqlString = "SELECT Activities_CategoryID AS ID, Activity_MainName AS [Κύρια Κατηγορία], Activity_SecondaryName AS Υποκατηγορία FROM Activities_Categories ORDER BY [Κύρια Κατηγορία], Υποκατηγορία"
        Dim dtCat As DataTable = RunSqlAccessR(sqlString)
        ' An empty Activities_Categories table is cleared, and its identity is reseeded with T-SQL
        ' DBCC CHECKIDENT. FrmActivities_Categories.FillActivitiesWithData is then called, and the
        ' main list is reloaded so the combo shows whatever that call added.
        If dtCat.Rows.Count = 0 Then
            sqlString = "DELETE FROM Activities_Categories"
            RunSqlAccessR(sqlString)
            sqlString = "DBCC CHECKIDENT(Activities_Categories, RESEED, 0);"
            RunSqlAccessR(sqlString)
            FrmActivities_Categories.FillActivitiesWithData()
            LoadCategories()

        End If


        ' Only a non-null true ForbitAddActivity in the first Settings row forbids typing new
        ' names. Without it, the secondary and third combos become DropDown, so free text can be
        ' typed; SaveActivity later stores that text as a new category row.
        sqlString = "SELECT ForbitAddActivity FROM Settings"
        '13-200127
        Dim dtForbit As DataTable = RunSqlAccessR(sqlString)
        Dim forbitAddAct As Boolean = False
        forbitAddAct = False
        ' No rows, a DBNull value or a false value all leave forbitAddAct False.
        If dtForbit.Rows.Count > 0 Then
            If Not IsDBNull(dtForbit.Rows(0).Item("ForbitAddActivity")) Then
                If dtForbit.Rows(0).Item("ForbitAddActivity") Then
                    forbitAddAct = True
                End If
            End If
        End If
        If Not forbitAddAct Then
            Me.cbSubCategory.DropDownStyle = ComboBoxStyle.DropDown
            Me.cbActName.DropDownStyle = ComboBoxStyle.DropDown
        End If

        ' "Κρούσμα" and "Επαφή" map to the same triple, and "Προληπτικά" maps to a different
        ' secondary and third name.
        If Not IsNothing(autoAddCovidActivity) Then
            Dim var_MainName As String = Nothing
            Dim var_SecondaryName As String = Nothing
            Dim var_ThirdName As String = Nothing
            Select Case autoAddCovidActivity
                Case "Κρούσμα"
                    var_MainName = "Ι. ΕΙΔΙΚΗ ΚΑΤΗΓΟΡΙΑ"
                    var_SecondaryName = "1. ΑΥΤΟΠΕΡΙΟΡΙΣΜΟΣ"
                    var_ThirdName = "ΑΥΤΟΠΕΡΙΟΡΙΣΜΟΣ ΛΟΓΩ COVID-19"


                Case "Επαφή"
                    var_MainName = "Ι. ΕΙΔΙΚΗ ΚΑΤΗΓΟΡΙΑ"
                    var_SecondaryName = "1. ΑΥΤΟΠΕΡΙΟΡΙΣΜΟΣ"
                    var_ThirdName = "ΑΥΤΟΠΕΡΙΟΡΙΣΜΟΣ ΛΟΓΩ COVID-19"

                Case "Προληπτικά"
                    var_MainName = "Ι. ΕΙΔΙΚΗ ΚΑΤΗΓΟΡΙΑ"
                    var_SecondaryName = "3. ΠΡΟΛΗΠΤΙΚΑ/ΕΥΡΥΘΜΗ ΛΕΙΤΟΥΡΓΙΑ ΣΧΟΛΕΙΟΥ"
                    var_ThirdName = "Παραμονή στο σπίτι προληπτικά ή για την εύρυθμη λειτουργία του Σχολείου"

                Case Else

            End Select
            ' The IF NOT EXISTS guard means repeated openings insert the triple only once, with
            ' ddkGrade 0. The names are constants written straight into the literal, so they do
            ' not pass through SqlText.
            sqlString = "if NOT EXISTS (SELECT * FROM Activities_Categories WHERE Activity_MainName='" & var_MainName & "' AND Activity_SecondaryName= '" & var_SecondaryName & "' AND Activity_ThirdName='" & var_ThirdName & "') INSERT INTO Activities_Categories (Activity_MainName, Activity_SecondaryName, Activity_ThirdName, ddkGrade) VALUES ('" & var_MainName & "', '" & var_SecondaryName & "', '" & var_ThirdName & "', " & 0 & ")"
            Dim dtCatCovid As DataTable = RunSqlAccessR(sqlString)
            ' Reloaded before the three texts are set so that a row inserted just now is in the
            ' list.
            LoadCategories()
            ' Main name first, then secondary, then third: each assignment that changes the
            ' selection runs the cascade handler, which rebinds the list below it before its text
            ' is set.
            cbCategory.Text = var_MainName
            cbSubCategory.Text = var_SecondaryName
            cbActName.Text = var_ThirdName
        End If


        '2002181
        If ActivityID = 0 Then
            ' The Save-and-Approve button is offered here only for a new activity, under the same
            ' rule that shows the category editor link.
            If ddkInclude = True Or UserPrivilages() = 0 Then btnSaveAndApprove.Visible = True

        End If

    End Sub

    ''' <summary>
    ''' Fills cbCategory with the distinct main names. In the ORDER BY, 'Άλλη δραστηριότητα' sorts
    ''' as ' 1', and the leading space places it before the other names: for names Β, Άλλη
    ''' δραστηριότητα and Α the order is Άλλη δραστηριότητα, Α, Β.
    ''' </summary>
    Private Sub LoadCategories()
        Dim sqlstring As String =
                   "SELECT (Activity_MainName) FROM Activities_Categories " &
                    "GROUP BY Activity_MainName " &
                    "ORDER BY CASE WHEN Activity_MainName='Άλλη δραστηριότητα' THEN ' 1' ELSE Activity_MainName END ASC"

        Dim dt As DataTable = RunSqlAccessR(sqlstring)
        ' Rebinding the DataSource replaces the current selection, which is why callers keep the
        ' three texts and the grade index beforehand and restore them afterwards.
        With cbCategory
            .DataSource = dt
            .DisplayMember = "Activity_MainName"
        End With
    End Sub

    ''' <summary>
    ''' The tree is root, then grade, then class, then student. For every checked student under a
    ''' class, every ancestor up to the root is expanded; an empty tree is left alone.
    ''' </summary>
    Private Sub ExpandNodes()
        If tvStudents.Nodes.Count > 0 Then
            With tvStudents
                tvStudents.Nodes(0).Expand()


                ' Students in the alphabetical branch sit one level higher and are not visited, so
                ' only the class branch decides what opens.
                For Each Level_1 As TreeNode In tvStudents.Nodes(0).Nodes
                    For Each Level_2 As TreeNode In Level_1.Nodes
                        For Each Level_3 As TreeNode In Level_2.Nodes
                            If Level_3.Checked Then

                                ' The walk stops at the root, whose Parent is Nothing.
                                Dim n As TreeNode = Level_3
                                While Not IsNothing(n.Parent)
                                    n.Parent.Expand()
                                    n = n.Parent
                                End While
                            End If
                        Next
                    Next
                Next

            End With

        End If

    End Sub

    ''' <summary>
    ''' Counts checked students in the class branch only. Each student also appears once in the
    ''' alphabetical branch, one level higher, so the count gives each student once. It needs at
    ''' least the root node and also expands it.
    ''' </summary>
    Private Function CountStudents()
        Dim studCount As Int32 = 0
        With tvStudents
            tvStudents.Nodes(0).Expand()
            ' Level_1 nodes are grades (and the alphabetical node), Level_2 are classes, and
            ' Level_3 are students; the alphabetical node's children have no Level_3 and add
            ' nothing.
            For Each Level_1 As TreeNode In tvStudents.Nodes(0).Nodes

                For Each Level_2 As TreeNode In Level_1.Nodes
                    For Each Level_3 As TreeNode In Level_2.Nodes
                        If Level_3.Checked Then studCount += 1
                    Next
                Next
            Next
        End With
        Return studCount
    End Function

    ''' <summary>
    ''' The category is found by ActCategoryID first. Without a match, the stored ActCategory text
    ''' is looked up as a main or secondary name, with a leading " -" stripped: " -Παρέλαση" is
    ''' searched as "Παρέλαση". Failing that, the text is shown as both main and secondary name.
    ''' Without a match by ID, the name is the record's ActName.
    ''' </summary>
    Private Sub LoadActivity()

        ' Every later read uses qActivity(0), so the ActivityID must exist in the cached
        ' Activities_ table.
        Dim qActivity = From Activity In Activities_
                     Where Activity.Item("ActivityID") = ActivityID
                     Select Activity


        Dim dt As DataTable
        ' The subquery maps the activity's ActCategoryID to its category row; if none is found,
        ' the names are looked up from the record's texts instead.
        Dim sqlString As String = "SELECT Activity_MainName, Activity_SecondaryName, Activity_ThirdName FROM Activities_Categories WHERE Activities_CategoryID IN (SELECT ActCategoryID FROM Activities WHERE ActivityID=" & ActivityID & ")"
        dt = RunSqlAccessR(sqlString)

        ' All three names start as "", so a triple the lookups do not fill is shown blank.
        Dim Activity_MainName = "", Activity_SecondaryName = "", Activity_ThirdName = ""

        ' The DataRow items are assigned to names declared without a type, so they are Object
        ' values and a DBNull would pass into the combo text as is.
        If dt.Rows.Count > 0 Then
            Activity_MainName = dt.Rows(0).Item("Activity_MainName")
            Activity_SecondaryName = dt.Rows(0).Item("Activity_SecondaryName")
            Activity_ThirdName = dt.Rows(0).Item("Activity_ThirdName")
        Else
            Activity_ThirdName = qActivity(0).Item("ActName")
            Dim ActCat As String = qActivity(0).Item("ActCategory")
            If Strings.Left(ActCat, 2) = " -" Then ActCat = Strings.Right(ActCat, ActCat.Length - 2)
            ' Either column may match the stripped text; the first row returned supplies both
            ' names.
            sqlString = "SELECT Activity_MainName, Activity_SecondaryName FROM Activities_Categories WHERE Activity_MainName='" & SqlText(ActCat) & "' OR Activity_SecondaryName ='" & SqlText(ActCat) & "'"
            dt = RunSqlAccessR(sqlString)
            If dt.Rows.Count > 0 Then
                Activity_MainName = dt.Rows(0).Item("Activity_MainName")
                Activity_SecondaryName = dt.Rows(0).Item("Activity_SecondaryName")
            Else
                ' The raw ActCategory text, including any leading " -", is used for both levels
                ' here.
                Activity_MainName = qActivity(0).Item("ActCategory")
                Activity_SecondaryName = qActivity(0).Item("ActCategory")

            End If

        End If
        '18241
        cbActName.Text = qActivity(0).Item("ActName")
        ' Main name first, so the cascade handlers can rebind the secondary and third lists before
        ' their texts are set; the third name is set last and is what remains selected.
        cbCategory.Text = Activity_MainName
        cbSubCategory.Text = Activity_SecondaryName
        cbActName.Text = Activity_ThirdName
        txtActDesc.Text = qActivity(0).Item("ActDesc")
        cbDDKGrade.Text = qActivity(0).Item("DDKGrade")
        ' These fields are read as they are; only ActivityLocked is guarded against DBNull and
        ' falls back to False.
        chkIncludeInDDK.Checked = qActivity(0).Item("IncludeInDDK")
        chkAbsenceSetByClassTeacher.Checked = qActivity(0).Item("AbsenceSetByClassTeacher")
        ' Only ActivityLocked passes through this DBNull check, falling back to False.
        chkActivityLocked.Checked = If(IsDBNull(qActivity(0).Item("ActivityLocked")), False, qActivity(0).Item("ActivityLocked"))
        chkNonSchoolTime.Checked = qActivity(0).Item("NonSchoolTime")

        ' ActPeriod is a ';'-joined list such as "3;4;5", giving From 3 and To 5. A
        ' non-school-time activity stores "99;99", and the period combos are then left untouched.
        Dim ActPeriods As String() = Split(qActivity(0).Item("ActPeriod"), ";")
        If Not chkNonSchoolTime.Checked Then
            cbFromPer.Text = ActPeriods(0)
            cbToPer.Text = ActPeriods(ActPeriods.Length - 1)
        End If


        ' ActDate is ';'-joined in yyyy/MM/dd form. A single date goes into the picker; several
        ' dates come from a recurrence, so the picker is disabled.
        Dim ActDates As String() = Split(qActivity(0).Item("ActDate"), ";")
        If ActDates.Length = 1 Then
            dtpActDate.Value = ActDates(0)

        Else
            dtpActDate.Enabled = False
        End If

        cbTeachers.Text = qActivity(0).Item("ActSupervisor")
        ' Detaching the handler keeps the stored ActRpt value from opening the recurrence dialog
        ' or asking for confirmation.
        RemoveHandler cbRpt.CheckedChanged, AddressOf CbRpt_CheckedChanged
        cbRpt.Checked = qActivity(0).Item("ActRpt")
        AddHandler cbRpt.CheckedChanged, AddressOf CbRpt_CheckedChanged
        ' Text holds the readable description and Tag the raw recurrence string; SaveActivity
        ' parses Tag, not Text.
        lblReccurence.Text = qActivity(0).Item("ActRptText")
        lblReccurence.Tag = qActivity(0).Item("ActRptString")
        If lblReccurence.Text <> "" Then lblReccurence.Cursor = Cursors.Hand
        ' ActAM is a comma list of AM values, e.g. "101,205"; ticking them fires AfterCheck, which
        ' mirrors each one into the alphabetical branch.
        Dim AMs As String() = Split(qActivity(0).Item("ActAM"), ",")
        ''ACT AM
        CheckOnLoad(AMs)

        ' Cleared only after all reads that use ActivityID, so the copy is read in full but saved
        ' as a new row.
        If CopyActivity = True Then ActivityID = 0

        ' Refreshed at the end because the checks above may leave the count out of date.
        SetStudentCountMessage()
    End Sub

    ''' <summary>
    ''' Walks root, grade, class and student, so only class-branch students are ticked here;
    ''' AfterCheck copies each tick to the alphabetical branch. The key is the text before the first
    ''' space, which matches how TreeViewFill builds every student node as "AM LastName FirstName".
    ''' </summary>
    Private Sub CheckOnLoad(AMs As String())
        For Each Level_1 As TreeNode In tvStudents.Nodes
            For Each Level_2 As TreeNode In Level_1.Nodes
                For Each Level_3 As TreeNode In Level_2.Nodes
                    For Each AM As TreeNode In Level_3.Nodes
                        ' A node text without a space makes InStr return 0 and Left get -1, so
                        ' this relies on the TreeViewFill text format.
                        If AMs.Contains(Strings.Left(AM.Text, InStr(AM.Text, " ") - 1)) Then
                            AM.Checked = True
                        End If
                    Next
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Binds the teachers' full names from the Teachers_ cache.
    ''' </summary>
    Private Sub LoadTeachers()
        Dim Q1 = From Teachers In Teachers_
                 Select Teachers.Item("FullName")

        cbTeachers.DataSource = Q1.ToList
        ' Starts with nothing selected, so the label stays empty until a teacher is picked or
        ' LoadActivity sets cbTeachers.Text.
        cbTeachers.SelectedIndex = -1


    End Sub
    ''' <summary>
    ''' A pick copies the name to lblTeacherName and hides the combo; index -1 (set by clearing)
    ''' shows the combo again so another teacher can be picked.
    ''' </summary>
    Private Sub CbTeachers_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbTeachers.SelectedIndexChanged
        If cbTeachers.SelectedIndex <> -1 Then
            lblTeacherName.Text = cbTeachers.Text
            cbTeachers.Visible = False
        Else
            cbTeachers.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Clearing the index fires CbTeachers_SelectedIndexChanged, which makes the combo visible
    ''' again.
    ''' </summary>
    Private Sub LblDelTeacherName_Click(sender As Object, e As EventArgs) Handles lblDelTeacherName.Click
        lblTeacherName.Text = ""
        cbTeachers.SelectedIndex = -1
    End Sub

    ''' <summary>
    ''' Checking opens the recurrence dialog. Unchecking asks for confirmation: Yes clears the
    ''' stored recurrence, and No re-checks the box with the handler detached so the dialog does not
    ''' open again.
    ''' </summary>
    Private Sub CbRpt_CheckedChanged(sender As Object, e As EventArgs) Handles cbRpt.CheckedChanged
        If cbRpt.Checked = True Then
            ActivityRecurrence()
        Else
            ' On Yes, both Text and Tag are emptied, so SaveActivity falls back to the single
            ' picker date.
            If MsgBox("Είστε σίγουρος ότι θέλετε να αφαιρέσετε την επανάληψη;", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "Αφαίρεση Επανάληψης") = MsgBoxResult.Yes Then
                lblReccurence.Text = ""
                lblReccurence.Tag = ""
                lblReccurence.Cursor = Cursors.Default
            Else
                ' The handler is detached so re-checking the box does not run this method again.
                RemoveHandler cbRpt.CheckedChanged, AddressOf CbRpt_CheckedChanged
                cbRpt.Checked = True
                AddHandler cbRpt.CheckedChanged, AddressOf CbRpt_CheckedChanged
            End If
        End If

        ' The picker is usable only without a recurrence, since a recurrence supplies its own
        ' start date.
        dtpActDate.Enabled = Not cbRpt.Checked

    End Sub

    ''' <summary>
    ''' Clicking the description reopens the dialog with the current string, but only while
    ''' recurrence is on.
    ''' </summary>
    Private Sub LblReccurence_Click(sender As Object, e As EventArgs) Handles lblReccurence.Click

        If cbRpt.Checked = True Then
            ActivityRecurrence()
        End If
    End Sub

    ''' <summary>
    ''' The Tag string goes in as strRecurrence and is read back after the modal dialog closes. The
    ''' ';' fields are: 0 start date, 1 Daily/Weekly/Monthly, 2 sub-mode, 3 values, 4 Times or Date,
    ''' and 5 the count or end date. Example "start;Daily;Every;2;Times;5" becomes "Επανάληψη κάθε 2
    ''' μέρες ξεκινώντας τη(ν) … και να επαναληφθεί 5 φορές".
    ''' </summary>
    Private Sub ActivityRecurrence()
        With frmActivityRecurrence
            ' DBNull (possible after LoadActivity copies a database value) is turned into ""
            ' before the string property reads it.
            If IsDBNull(lblReccurence.Tag) Then lblReccurence.Tag = ""
            .strRecurrence = lblReccurence.Tag
            .ShowDialog()
            ' An empty string after the dialog means no recurrence was chosen; see the Else
            ' branch.
            If .strRecurrence <> "" Then 'ρεκουρεντ στρινγκ
                Dim Txt As String = Nothing
                ' Params is split from the string the dialog returned, not from the old Tag.
                Dim Params As String() = Split(.strRecurrence, ";")
                Txt = Txt & "Επανάληψη "
                ' A value of 1 for Daily/Every gives "κάθε μέρα"; any other interval is written as
                ' a number of days, and WeekDays gives "καθημερινά".
                Select Case Params(1)
                    Case "Daily"
                        If Params(2) = "Every" Then
                            If Params(3) = 1 Then
                                Txt = Txt & "κάθε μέρα "
                            Else
                                Txt = Txt & "κάθε " & Params(3) & " μέρες "
                            End If
                        ElseIf Params(2) = "WeekDays" Then
                            Txt = Txt & "καθημερινά "
                        End If

                    ' Field 3 is "n,day,day…", with the interval in weeks first; e.g. "2,A,B"
                    ' gives "κάθε 2 εβδομάδες τη(ν) A,B".
                    Case "Weekly"
                        Txt = Txt & "κάθε " & Split(Params(3), ",")(0) & " εβδομάδες τη(ν) "
                        Dim p2 As String() = Split(Params(3), ",")
                        For i = 1 To p2.Count - 1
                            Txt = Txt & p2(i) & ","
                        Next
                        ' Removes the comma left after the last day name.
                        Txt = Strings.Left(Txt, Txt.Length - 1)
                        Txt = Txt & " "

                    ' Day mode uses "d,n" for the d-th day of every n-th month; Every mode uses
                    ' three comma parts that are written in order.
                    Case "Monthly"
                        If Params(2) = "Day" Then
                            Txt = Txt & "κάθε " & Split(Params(3), ",")(0) _
                               & "η μέρα κάθε " & Split(Params(3), ",")(1) & "ο μήνα "
                        ElseIf Params(2) = "Every" Then
                            ' Every mode writes the three comma parts of field 3 in order, the
                            ' third as the month interval.
                            Txt = Txt & "την " & Split(Params(3), ",")(0) & " " & Split(Params(3), ",")(1) & " κάθε " & Split(Params(3), ",")(2) & "ο μήνα"
                        End If
                End Select

                ' The start date is written with the full weekday name in dd/MM/yyyy form.
                Txt = Txt & " ξεκινώντας τη(ν) " & CDate(Params(0)).ToString("dddd dd/MM/yyyy") & " "
                ' Only the matching end clause is added; any other value in field 4 leaves the
                ' text without one.
                If Params(4) = "Times" Then
                    Txt = Txt & " και να επαναληφθεί " & Params(5) & " φορές"
                ElseIf Params(4) = "Date" Then
                    Txt = Txt & " και να τελειώσει τη(ν) " & CDate(Params(5)).ToString("dddd dd/MM/yyyy") & " "
                End If

                lblReccurence.Text = Txt
                ' The description and the raw string are stored together, so the label and
                ' SaveActivity stay consistent.
                lblReccurence.Tag = .strRecurrence
                lblReccurence.Cursor = Cursors.Hand
                .Dispose()
            Else
                ' With no earlier description, an empty result unchecks cbRpt silently (handler
                ' detached). An existing recurrence is kept when the dialog returns empty.
                If lblReccurence.Text = "" Then
                    RemoveHandler cbRpt.CheckedChanged, AddressOf CbRpt_CheckedChanged
                    cbRpt.Checked = False
                    AddHandler cbRpt.CheckedChanged, AddressOf CbRpt_CheckedChanged
                End If

            End If
        End With
    End Sub
    Private Sub CmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

#Region "save act"
    ''' <summary>
    ''' The result in hasErrors is not used here; on success SaveActivity closes the form itself.
    ''' </summary>
    Private Sub CmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Dim hasErrors As Boolean = True
        SaveActivity(hasErrors)

    End Sub

    ''' <summary>
    ''' Each failed check shows a message and returns with hasErrors still True and the form open.
    ''' Only a run through every step sets it to False and closes the form. The order is: input
    ''' checks, category insert, AM and date lists, absence conflicts, test conflicts, Activities
    ''' write, Activities_ActAM rebuild, and optional Absence update.
    ''' </summary>
    Private Sub SaveActivity(Optional ByRef hasErrors As Boolean = True)
        hasErrors = True
        ' cbDDKGrade.Text is converted for the numeric comparison. Including the activity requires
        ' a grade above 0, and a grade above 0 requires the activity to be included.
        If chkIncludeInDDK.Checked = True And cbDDKGrade.Text = 0 Then
            MsgBox("Έχετε επιλέξει τη συμπερίληψη της δραστηριότητας στο Δ.Δ.Κ. για σκοπούς αξιολόγησης αλλά δεν έχετε επιλέξει μονάδες. Παρακαλώ διορθώστε.", MsgBoxStyle.Information, "Λάθος Επιλογές")
            cbDDKGrade.Focus()
            Exit Sub
        ElseIf chkIncludeInDDK.Checked = False And cbDDKGrade.Text > 0 Then
            MsgBox("Δεν έχετε επιλέξει τη συμπερίληψη της δραστηριότητας στο Δ.Δ.Κ. για σκοπούς αξιολόγησης αλλά έχετε επιλέξει μονάδες. Παρακαλώ διορθώστε.", MsgBoxStyle.Information, "Λάθος Επιλογές")
            cbDDKGrade.Focus()
            Exit Sub
        End If

        ' Only the third name is required; empty main or secondary texts still reach the category
        ' insert.
        If cbActName.Text = "" Then
            MsgBox("Το 'Όνομα Δραστηριότητας' είναι υποχρεωτικό. Παρακαλώ συμπληρώστε και ξαναδοκιμάστε.", MsgBoxStyle.Information, "Υποχρεωτικό Πεδίο")
            cbActName.Focus()
            Exit Sub
        End If

        ' Both period combos must have a list selection unless the activity is outside school
        ' time.
        If cbFromPer.SelectedIndex = -1 And Not chkNonSchoolTime.Checked Then
            MsgBox("Δεν έχετε συμπληρώσει την περίοδο. Παρακαλώ συμπληρώστε και ξαναδοκιμάστε.", MsgBoxStyle.Information, "Υποχρεωτικό Πεδίο")
            cbFromPer.Focus()
            Exit Sub

        End If

        If cbToPer.SelectedIndex = -1 And Not chkNonSchoolTime.Checked Then
            MsgBox("Δεν έχετε συμπληρώσει την περίδο. Παρακαλώ συμπληρώστε και ξαναδοκιμάστε.", MsgBoxStyle.Information, "Υποχρεωτικό Πεδίο")
            cbToPer.Focus()
            Exit Sub
        End If
        ' Val compares the numbers, so From 5 with To 3 is rejected while From 3 with To 5 passes.
        If Val(cbFromPer.Text) > Val(cbToPer.Text) Then
            MsgBox("Η περίοδος έναρξης της Δραστηριότητας πρέπει να είναι πριν την περίοδο λήξης. Παρακαλώ διορθώστε και ξαναδοκιμάστε.", MsgBoxStyle.Information, "Λάθος Δεδομένα")
            cbFromPer.Focus()
            Exit Sub
        End If

        ' Only the first Settings_ row's SchoolYear is used.
        Dim SchoolYears = From Settings In Settings_
            Select SchoolYear = Settings.Item("SchoolYear")

        If SchoolYears.Count = 0 Then
            MsgBox("Ο διαχειριστής δεν έχει συμπληρώσει τη σχολική χρονιά. Παρακαλώ επικοινωνήστε με το διαχειριστή του προγράμματος", MsgBoxStyle.Information, "Λείπει η Σχολική Χρονιά")
            Exit Sub
        End If
        ' The year text is in "YYYY - YYYY" form. After the spaces are removed and the text is
        ' split on '-', the year runs from 1 July of the first year to 30 June of the second, and
        ' a picker date outside that range is refused.
        Dim schoolyear_ As String() = Split(Replace(SchoolYears(0), " ", ""), "-")
        Dim syStartDate As Date = CDate(schoolyear_(0) & "/7/1")
        Dim syEndDate As Date = CDate(schoolyear_(1) & "/6/30")
        ' Only the picker date is checked; recurrence dates are not compared with the school year.
        If dtpActDate.Value < syStartDate Or dtpActDate.Value > syEndDate Then
            MsgBox("Η 'Ημερομηνια' αναφέρεται σε άλλη σχολική χρονιά. Παρακαλώ διορθώστε και ξαναδοκιμάστε.", MsgBoxStyle.Information, "Υποχρεωτικό Πεδίο")
            dtpActDate.Focus()
            Exit Sub
        End If

        ' Searches from the root, so a tick anywhere in the tree satisfies this check.
        If Not AtLeastOneNodeChecked(tvStudents.Nodes(0)) Then
            MsgBox("Δεν έχετε επιλέξει συμμετέχοντες στη Δραστηριότητας. Παρακαλώ διορθώστε και ξαναδοκιμάστε.", MsgBoxStyle.Information, "Λάθος Δεδομένα")
            Exit Sub
        End If

        ' Any typed triple not yet in Activities_Categories is added here without a ddkGrade, so
        ' that it gets an ID before the activity row stores ActCategoryID.
        Dim sqlstring As String =
            "if NOT EXISTS (SELECT * FROM Activities_Categories WHERE Activity_MainName='" & SqlText(cbCategory.Text) & "' AND Activity_SecondaryName= '" & SqlText(cbSubCategory.Text) & "' AND Activity_ThirdName='" & SqlText(cbActName.Text) & "') INSERT INTO Activities_Categories (Activity_MainName, Activity_SecondaryName, Activity_ThirdName) VALUES ('" & SqlText(cbCategory.Text) & "', '" & SqlText(cbSubCategory.Text) & "', '" & SqlText(cbActName.Text) & "')"
        '20210303 Bug
        RunSqlAccessR(sqlstring)


        '20210303
        Dim tmpCatText = cbCategory.Text
        ' The three texts and the grade index are kept because LoadCategories rebinds cbCategory
        ' and resets the lists below it.
        Dim tmpSubCatText = cbSubCategory.Text
        Dim tmpThirdCatText = cbActName.Text
        Dim tmpddkGrade = cbDDKGrade.SelectedIndex
        ' Reloading puts a row inserted just now into the lists, so the restored cbActName
        ' selection can carry its ID as SelectedValue.
        LoadCategories()
        cbCategory.Text = tmpCatText
        ' Called directly so the subcategory list for the restored main name is bound before
        ' cbSubCategory.Text is set.
        CbCategory_SelectedIndexChanged(Nothing, Nothing)
        cbSubCategory.Text = tmpSubCatText
        cbActName.Text = tmpThirdCatText
        cbDDKGrade.SelectedIndex = tmpddkGrade
        '
        Dim Tmsyndrofitis As String = ""
        ' Tmsyndrofitis collects the checked class nodes and AMs the checked students, both from
        ' the class branch. Alphabetical entries have no children, so they never count as classes.
        Dim AMs As String = ""
        For Each Level_1 As TreeNode In tvStudents.Nodes(0).Nodes

            For Each Level_2 As TreeNode In Level_1.Nodes

                ' A class counts only when the node itself is checked, which AfterCheck does once
                ' all its students are ticked.
                If Level_2.Nodes.Count > 0 And Level_2.Checked = True Then Tmsyndrofitis = Tmsyndrofitis & Level_2.Text & ","

                For Each Level_3 As TreeNode In Level_2.Nodes
                    ' The AM is the text before the first space, e.g. "205 Last First" gives 205.
                    If Level_3.Checked = True Then AMs = AMs & Strings.Left(Level_3.Text, InStr(Level_3.Text, " ") - 1) & ","
                Next
            Next
        Next

        ' Both lists drop the trailing comma; e.g. "Α1,Β2," becomes "Α1,Β2".
        If Tmsyndrofitis.Length > 0 Then Tmsyndrofitis = Strings.Left(Tmsyndrofitis, Tmsyndrofitis.Length - 1)
        If AMs.Length > 0 Then AMs = Strings.Left(AMs, AMs.Length - 1)

        ' Dates stays Nothing unless the recurrence string yields at least one date, which selects
        ' the single-date fallback further down.
        Dim Dates As DateTime() = Nothing 'initialize array
        If Not IsDBNull(lblReccurence.Tag) Then
            If lblReccurence.Tag <> "" Then 'ρεκουρεντ στρινγκ
                Dim rt As String = lblReccurence.Tag
                ' The fields are the same as those written by the recurrence dialog: start; kind;
                ' sub-mode; values; Times or Date; count or end date.
                Dim Params As String() = Split(rt, ";")
                Dim dtStart As Date = CDate(Params(0))

                Dim EndTimes As Int32 = 0
                ' A Date set to Nothing is Date.MinValue, so "EndDate <> Nothing" is False in
                ' Times mode; every loop below stops either after EndTimes dates or after EndDate.
                Dim EndDate As Date = Nothing

                ' Times mode converts field 5 to a count, and Date mode converts it to an end
                ' date.
                If Params(4) = "Times" Then
                    EndTimes = Params(5)
                ElseIf Params(4) = "Date" Then
                    EndDate = CDate(Params(5))
                End If

                Select Case Params(1)
                    Case "Daily"
                        ' Every mode steps by the interval in field 3: with Times 3 and interval 2
                        ' it gives the start day, start+2 and start+4.
                        If Params(2) = "Every" Then
                            Dim c As Int32 = 0
                            Dim dt As Date = dtStart
                            ' In Times mode c counts the stored dates, so the loop ends once
                            ' EndTimes dates are stored.
                            While (EndTimes <> 0 And c <= EndTimes - 1) Or (EndDate <> Nothing And dt <= EndDate)
                                ReDim Preserve Dates(c)
                                Dates(c) = dt
                                c += 1
                                dt = dt.AddDays(Params(3))
                            End While

                        ElseIf Params(2) = "WeekDays" Then
                            ' WeekDays mode moves one day at a time and stores only Monday to
                            ' Friday, so weekends do not count toward EndTimes.
                            Dim c As Int32 = 0
                            Dim dt As Date = dtStart
                            While (EndTimes <> 0 And c <= EndTimes - 1) Or (EndDate <> Nothing And dt <= EndDate)
                                ' DayOfWeek comes from the date itself and does not depend on
                                ' culture.
                                If dt.DayOfWeek <> DayOfWeek.Saturday And dt.DayOfWeek <> DayOfWeek.Sunday Then
                                    ReDim Preserve Dates(c)
                                    Dates(c) = dt
                                    c = c + 1
                                End If
                                dt = dt.AddDays(1)
                            End While
                        End If

                    Case "Weekly"
                        ' Params2(0) is the week interval and the rest are day names, compared
                        ' with GetDayNameByDate for each day walked.
                        Dim c As Int32 = 0
                        Dim dt As Date = dtStart

                        Dim Params2 As String() = Split(Params(3), ",")

                        While (EndTimes <> 0 And c <= EndTimes - 1) Or (EndDate <> Nothing And dt <= EndDate)
                            ' Day names must match exactly what GetDayNameByDate returns for a
                            ' date to be stored.
                            If Params2.Contains(GetDayNameByDate(dt)) Then
                                ReDim Preserve Dates(c)
                                Dates(c) = dt
                                c += 1
                                ' After a stored day, dt jumps 7*(interval-1) days before the
                                ' usual one-day step; with interval 1 the jump is zero.
                                dt = dt.AddDays(7 * (Params2(0) - 1))
                            End If

                            dt = dt.AddDays(1)
                        End While

                    Case "Monthly"
                        ' Day mode stores dates whose day of month equals the first value, then
                        ' advances by (interval-1) months plus one day. With "15,1" it gives the
                        ' 15th of each month.
                        If Params(2) = "Day" Then
                            Dim c As Int32 = 0
                            Dim dt As Date = dtStart
                            While (EndTimes <> 0 And c <= EndTimes - 1) Or (EndDate <> Nothing And dt <= EndDate)
                                ' A month without that day (e.g. 31) is passed over, since no date
                                ' in it matches.
                                If dt.Day = Split(Params(3), ",")(0) Then
                                    ReDim Preserve Dates(c)
                                    Dates(c) = dt
                                    c += 1
                                    ' The value is converted from the split text into the number
                                    ' of months to add.
                                    dt = dt.AddMonths(Split(Params(3), ",")(1) - 1)
                                End If
                                dt = dt.AddDays(1)
                            End While
                        ElseIf Params(2) = "Every" Then

                        End If

                End Select
            End If

        End If


        ' Without recurrence dates, the single picker date becomes the only date.
        If IsNothing(Dates) Then
            ReDim Preserve Dates(0)
            Dates(0) = dtpActDate.Value
        End If

        ' Dates are joined as "yyyy/MM/dd;yyyy/MM/dd", the same form LoadActivity splits and the
        ' later queries match.
        Dim ActDate As String = ""
        For Each dte As DateTime In Dates
            ActDate = ActDate & dte.ToString("yyyy/MM/dd") & ";"
        Next
        ' Removes the trailing ';'.
        ActDate = Strings.Left(ActDate, ActDate.Length - 1)
        ' From 3 to 5 gives "3;4;5". Non-school time stores "99;99", which LoadActivity reads as a
        ' sign not to set the periods.
        Dim ActPeriod As String = ""
        If chkNonSchoolTime.Checked = False Then
            ' Val returns Double, but whole numbers print without a decimal part, so Ktr 3 gives
            ' "3".
            For Ktr As Double = Val(cbFromPer.Text) To Val(cbToPer.Text)
                ActPeriod = ActPeriod & "" & Ktr & ";"
            Next
            ActPeriod = Strings.Left(ActPeriod, ActPeriod.Length - 1)
        Else
            ' The fixed "99;99" value marks the activity as outside school time for LoadActivity.
            ActPeriod = "99;99"
        End If

        ' HasTests, once set by the user's consent, makes the save update Absence rows afterwards.
        Dim HasTests As Boolean = False
        ' x counts the students listed in a message: names 1 to 24 are written, and the 25th adds
        ' "και άλλοι..." instead.
        Dim x As Int32 = 0

        '15315
        If chkNonSchoolTime.Checked = False Then
            ' The absence checks run only for school-time activities; GroupAM will hold the
            ' students whose membership changed.
            Dim GroupAM As String() = Nothing
            ' Reads the AMs stored for this ActivityID whose activity still has the same dates and
            ' periods. If the dates or periods changed, nothing is returned and every new AM
            ' counts as changed.
            sqlstring = "SELECT Activities_ActAM.ActAM FROM Activities_ActAM " &
                "JOIN Activities ON Activities_ActAM.ActivityID = Activities.ActivityID " &
                "WHERE Activities.ActivityID=" & ActivityID & " AND ActDate='" & ActDate & "' AND ActPeriod='" & ActPeriod & "'"


            Dim dt As DataTable = RunSqlAccessR(sqlstring)
            ' Each row grows GroupAM by one element, since ReDim Preserve with the current length
            ' adds one slot.
            For Each dr As DataRow In dt.Rows
                If IsNothing(GroupAM) Then ReDim GroupAM(0) Else ReDim Preserve GroupAM(GroupAM.Length)
                GroupAM(GroupAM.Length - 1) = dr.Item("ActAM")
            Next

            ' AM_ is the new AM list from the tree, built the same way as AMs.
            Dim AM_ As String() = Split(AMs, ",")
            ' Each AM present in both lists is blanked in both. With old {1,2} and new {2,3},
            ' GroupAM becomes {1,""} and AM_ {"",3}.
            If Not IsNothing(GroupAM) Then
                For i = 0 To GroupAM.Length - 1
                    For j = 0 To AM_.Length - 1
                        If AM_(j) = GroupAM(i) Then
                            GroupAM(i) = ""
                            AM_(j) = ""
                        End If
                    Next
                Next
            End If

            ' New AMs missing from GroupAM are appended; continuing the example, 3 is added while
            ' "" is already there, giving {1,"",3}: those removed and those added.
            For k = 0 To AM_.Length - 1
                If IsNothing(GroupAM) OrElse Not GroupAM.Contains(AM_(k)) Then
                    If IsNothing(GroupAM) Then ReDim GroupAM(0) Else ReDim Preserve GroupAM(GroupAM.Length)
                    GroupAM(GroupAM.Length - 1) = AM_(k)
                End If
            Next

            ' Dates are quoted for an SQL IN list, e.g. "'d1','d2'".
            Dim ActDateNew As String() = Nothing
            For Each dte As DateTime In Dates
                If IsNothing(ActDateNew) Then
                    ReDim ActDateNew(0)
                Else
                    ReDim Preserve ActDateNew(ActDateNew.Length)
                End If
                ActDateNew(ActDateNew.Length - 1) = "'" & dte.ToString("yyyy/MM/dd") & "'"
            Next

            ' Join inserts commas only between items, so the list has no trailing comma.
            Dim ActDates_Join As String = Join(ActDateNew, ",")
            ' pred is the full new AM list, used to decide who is named in the class-teacher
            ' message.
            Dim pred As String() = Split(AMs, ",")

            ' Finds every student with an Absence row on any of the dates within the selected
            ' period range.
            sqlstring = "SELECT Class, AM, LastName, FirstName FROM Students WHERE StudentID IN (SELECT StudentID FROM Absence WHERE AbDate IN (" & ActDates_Join & ") AND Period>=" & cbFromPer.Text & " AND Period<=" & cbToPer.Text & " )"
            Dim dt1 As DataTable = RunSqlAccessR(sqlstring)
            ' The class-teacher setting is checked only when such absences exist and the stored
            ' activity row is found.
            If dt1.Rows.Count > 0 Then
                'Get Absence Decision
                Dim AbsenceSetByClassTeacherOLD As Boolean = False
                ' A new activity (ActivityID 0) gets no row here, so the setting comparison is
                ' skipped.
                Dim sqlStringTmp As String = "SELECT AbsenceSetByClassTeacher FROM Activities WHERE ActivityID=" & ActivityID & ""
                Dim dtTmp As DataTable = RunSqlAccessR(sqlStringTmp)
                ' The stored value is read directly from the row.
                If dtTmp.Rows.Count > 0 Then
                    AbsenceSetByClassTeacherOLD = dtTmp.Rows(0).Item("AbsenceSetByClassTeacher")

                    Dim AbsenceSetByClassTeacherOLD_FullText As String = ""
                    If AbsenceSetByClassTeacherOLD = True Then
                        AbsenceSetByClassTeacherOLD_FullText = "η επιλογή 'Υπεύθυνος για τις απουσίες είναι ο καθηγητής της τάξης.' ήταν ενεργοποιημένη και αυτό δεν μπορεί να αλλάξει."
                    Else
                        AbsenceSetByClassTeacherOLD_FullText = "η επιλογή 'Υπεύθυνος για τις απουσίες είναι ο καθηγητής της τάξης.' ήταν απενεργοποιημένη και αυτό δεν μπορεί να αλλάξει."

                    End If
                    ' Only a change of the class-teacher setting triggers this message, and it
                    ' lists only absent students who are in the new selection.
                    If AbsenceSetByClassTeacherOLD <> chkAbsenceSetByClassTeacher.Checked Then
                        Dim msgTmp As String = ""
                        Dim msgTmp2 As Boolean = False
                        ' The x counter caps the list at 24 names followed by "και άλλοι...".
                        For Each dr As DataRow In dt1.Rows
                            If Not IsNothing(pred) Then
                                If pred.Contains(dr.Item("AM")) Then
                                    x += 1
                                    ' Names 1 to 24 are written out; the 25th adds "και άλλοι..."
                                    ' once and later ones add nothing.
                                    If x < 25 Then
                                        Dim msg As String = dr.Item("Class") & " " & dr.Item("AM") & " " & dr.Item("LastName") & " " & dr.Item("FirstName")
                                        msgTmp = msgTmp & msg & vbNewLine
                                        msgTmp2 = True
                                    ElseIf x = 25 Then
                                        msgTmp = msgTmp & "και άλλοι..." & vbNewLine
                                    End If
                                End If
                            End If
                        Next
                        ' Nothing happens unless at least one selected student was named.
                        If msgTmp2 = True Then


                            ' The duties cache is loaded on first use.
                            If IsNothing(tblExtraDuties_) Then CopyTabletblExtraDuties_()
                            ' Looks for approved duties of dtType 13 for the current TeacherName;
                            ' any match, or a privilege value of 3 or less, allows an override.
                            Dim q = From Duties In tblExtraDuties_
                                 Where Duties("dtTeacherName") = TeacherName And Duties("dtType") = 13 And Duties("dtApproved") = 1
                                    Select dtType = Duties("dtType"), dtClass = Duties("dtClass"), dtApproved = Duties("dtApproved")
                            Dim qlist = q.ToList
                            Dim teacherPriviligesID As Int32 = UserPrivilages()
                            ' Users with the override first see the blocking message, then get a
                            ' Yes/No choice. Yes sets HasTests and the save continues; No aborts
                            ' it.
                            If teacherPriviligesID <= 3 Or qlist.Count > 0 Then
                                msgTmp = msgTmp & "Για τους πιο πάνω μαθητές " & AbsenceSetByClassTeacherOLD_FullText & vbNewLine & "Η αποθήκευση δεν μπορεί να συνεχίσει."
                                MsgBox(msgTmp, MsgBoxStyle.OkOnly, "Αδύνατη αποθήκευση")
                                Dim msgStr_ As String = ""
                                ' The role text in the question comes from teacherPrivileges for
                                ' the privilege value and from SpDt for the duty type, joined with
                                ' " και " when both apply.
                                If teacherPriviligesID <= 3 Then
                                    If teacherPrivileges.ContainsKey(teacherPriviligesID) Then
                                        msgStr_ = teacherPrivileges.Item(teacherPriviligesID)
                                    End If
                                End If
                                ' The SpDt text for the duty type fills an empty role text or is
                                ' appended after " και ".
                                If qlist.Count > 0 Then
                                    If msgStr_ = "" Then
                                        If SpDt.ContainsKey(qlist.FirstOrDefault.dtType) Then
                                            msgStr_ = SpDt.Item(qlist.FirstOrDefault.dtType)
                                        End If
                                    Else
                                        msgStr_ += " και " & SpDt.Item(qlist.FirstOrDefault.dtType)
                                    End If
                                End If

                                ' Yes is the only way past this check for a user who has the
                                ' override.
                                If MsgBox("Ως " & msgStr_ & " έχετε δικαίωμα να αλλάξετε τις απουσίες των καθηγητών. Θέλετε να τροποποιηθούν οι απουσίες έτσι ώστε να συνάδουν με τις επιλογές της δραστηριότητας;", MsgBoxStyle.YesNo, "Τροποποίηση Απουσιών") = MsgBoxResult.Yes Then
                                    HasTests = True
                                Else
                                    Exit Sub
                                End If
                            Else
                                ' Users without the override see the message and the save stops.
                                msgTmp = msgTmp & "Για τους πιο πάνω μαθητές " & AbsenceSetByClassTeacherOLD_FullText & vbNewLine & "Η αποθήκευση δεν μπορεί να συνεχίσει."
                                MsgBox(msgTmp, MsgBoxStyle.OkOnly, "Αδύνατη αποθήκευση")
                                Exit Sub
                            End If


                        End If

                    End If
                End If

            End If

            ' m receives the dates stored for this activity, so the dates removed by this edit can
            ' be found.
            sqlstring = "SELECT ActDate FROM Activities WHERE ActivityID=" & ActivityID & ""
            Dim dt3 As DataTable = RunSqlAccessR(sqlstring)
            Dim m As String() = Nothing
            If dt3.Rows.Count > 0 Then m = Split(dt3.Rows(0).Item("ActDate"), ";")

            ' dateToProcess keeps each stored date not found in the new Dates, i.e. the dates
            ' being removed.
            Dim dateToProcess As String() = Nothing
            If Not IsNothing(m) Then
                ' Each stored date is compared as text with every new date in yyyy/MM/dd form.
                For Each d As String In m

                    Dim found As Boolean = False
                    For Each dd As DateTime In Dates
                        If d = dd.ToString("yyyy/MM/dd") Then
                            found = True
                            Exit For
                        End If
                    Next

                    If found = False Then
                        If IsNothing(dateToProcess) Then
                            ReDim dateToProcess(0)
                        Else
                            ReDim Preserve dateToProcess(dateToProcess.Length)
                        End If
                        dateToProcess(dateToProcess.Length - 1) = d
                    End If
                Next
            End If

            ' m is replaced by the removed dates, or set to Nothing when none were removed.
            If Not IsNothing(dateToProcess) Then
                ReDim m(dateToProcess.Length)
                Dim i As Integer = 0
                For Each v In dateToProcess
                    m(i) = v
                    i = i + 1
                Next
            Else
                m = Nothing
            End If

            ' The quoted, comma-joined list is built from m when there are removed dates.
            Dim dateToProcessStr As String = ""
            If Not IsNothing(m) Then
                For Each d In m
                    dateToProcessStr = dateToProcessStr & "'" & d & "',"
                Next
                dateToProcessStr = Strings.Left(dateToProcessStr, dateToProcessStr.Length - 1)
            End If

            ' With no removed dates, or no stored row, the new dates are checked instead: one date
            ' becomes "'d'", and several become "'d1','d2'".
            If dateToProcessStr = "" Then
                If ActDate.Contains(";") Then
                    Dim newDates As String() = Split(ActDate, ";")
                    For Each d In newDates
                        dateToProcessStr = dateToProcessStr & "'" & d & "',"
                    Next
                    dateToProcessStr = Strings.Left(dateToProcessStr, dateToProcessStr.Length - 1)
                Else
                    dateToProcessStr = "'" & ActDate & "'"
                End If
            End If

            ' Absences on those dates within the period range are matched against GroupAM, the
            ' students added or removed, for the second conflict message.
            sqlstring = "SELECT Class, AM, LastName, FirstName FROM Students WHERE StudentID IN (SELECT StudentID FROM Absence WHERE AbDate IN (" & dateToProcessStr & ") AND Period>=" & cbFromPer.Text & " AND Period<=" & cbToPer.Text & " )"
            Dim dt2 As DataTable = RunSqlAccessR(sqlstring)
            If dt2.Rows.Count > 0 Then
                Dim HasTestsStr As String = ""
                Dim studentsFound As Boolean = False

                ' x is not reset here, so names counted in the class-teacher message count toward
                ' the same limit of 24.
                For Each dr As DataRow In dt2.Rows
                    If Not IsNothing(GroupAM) Then
                        If GroupAM.Contains(dr.Item("AM")) Then
                            x += 1
                            If x < 25 Then
                                Dim msg As String = dr.Item("Class") & " " & dr.Item("AM") & " " & dr.Item("LastName") & " " & dr.Item("FirstName")
                                HasTestsStr = HasTestsStr & msg & vbNewLine
                                studentsFound = True
                            ElseIf x = 25 Then
                                HasTestsStr = HasTestsStr & "και άλλοι..." & vbNewLine
                            End If

                        End If
                    End If
                Next
                ' The same override rule as the class-teacher check applies: approved dtType 13
                ' duty or privilege 3 or less.
                If studentsFound = True Then
                    If IsNothing(tblExtraDuties_) Then CopyTabletblExtraDuties_()
                    Dim q = From Duties In tblExtraDuties_
                                 Where Duties("dtTeacherName") = TeacherName And Duties("dtType") = 13 And Duties("dtApproved") = 1
                                    Select dtType = Duties("dtType"), dtClass = Duties("dtClass"), dtApproved = Duties("dtApproved")
                    Dim qlist = q.ToList
                    Dim teacherPriviligesID As Int32 = UserPrivilages()
                    ' For users with the override, the blocking message is shown before the Yes/No
                    ' question.
                    If teacherPriviligesID <= 3 Or qlist.Count > 0 Then
                        HasTestsStr = HasTestsStr & "Για τους πιο πάνω μαθητές έχουν ήδη περαστεί απουσίες." & vbNewLine & "Η αποθήκευση δεν μπορεί να συνεχίσει."
                        MsgBox(HasTestsStr, MsgBoxStyle.OkOnly, "Αδύνατη αποθήκευση")
                        Dim msgStr_ As String = ""
                        If teacherPriviligesID <= 3 Then
                            If teacherPrivileges.ContainsKey(teacherPriviligesID) Then
                                msgStr_ = teacherPrivileges.Item(teacherPriviligesID)
                            End If
                        End If
                        If qlist.Count > 0 Then
                            If msgStr_ = "" Then
                                If SpDt.ContainsKey(qlist.FirstOrDefault.dtType) Then
                                    msgStr_ = SpDt.Item(qlist.FirstOrDefault.dtType)
                                End If
                            Else
                                msgStr_ += " και " & SpDt.Item(qlist.FirstOrDefault.dtType)
                            End If
                        End If

                        ' Yes sets HasTests, so the Absence rows are updated after the activity is
                        ' written.
                        If MsgBox("Ως " & msgStr_ & " έχετε δικαίωμα να αλλάξετε τις απουσίες των καθηγητών. Θέλετε να τροποποιηθούν οι απουσίες έτσι ώστε να συνάδουν με τις επιλογές της δραστηριότητας;", MsgBoxStyle.YesNo, "Τροποποίηση Απουσιών") = MsgBoxResult.Yes Then
                            HasTests = True
                        Else
                            Exit Sub
                        End If

                    Else
                        ' Without the override the save stops here.
                        HasTestsStr = HasTestsStr & "Για τους πιο πάνω μαθητές έχουν ήδη περαστεί απουσίες." & vbNewLine & "Η αποθήκευση δεν μπορεί να συνεχίσει."
                        MsgBox(HasTestsStr, MsgBoxStyle.OkOnly, "Αδύνατη αποθήκευση")
                        Exit Sub
                    End If
                End If
            End If
        End If


        ' HasTestsAM and AM carry the students warned about tests into the Activities_ActAM
        ' rebuild, where they get tstWarned 1.
        Dim HasTestsAM As Boolean = False
        Dim AM As String() = Nothing


        ' The test check runs only for school-time activities.
        If chkNonSchoolTime.Checked = False Then
            Dim AM_ As String() = Split(AMs, ",")
            Dim GroupAM As String() = Nothing

            ' Stored students with tstWarned 0 for the same dates and periods are taken out of
            ' AM_, so they are not listed in the test warning.
            sqlstring = "SELECT Activities_ActAM.ActAM FROM Activities_ActAM " &
                "JOIN Activities ON Activities_ActAM.ActivityID = Activities.ActivityID " &
                "WHERE Activities.ActivityID=" & ActivityID & " AND tstWarned=0 AND ActDate='" & ActDate & "' AND ActPeriod='" & ActPeriod & "'"

            Dim dt As DataTable = RunSqlAccessR(sqlstring)
            For Each dr As DataRow In dt.Rows
                If IsNothing(GroupAM) Then ReDim GroupAM(0) Else ReDim Preserve GroupAM(GroupAM.Length)
                GroupAM(GroupAM.Length - 1) = dr.Item("ActAM")
            Next

            ' Matching entries become "" and never match an AM returned by StudentsWhoHaveTest.
            If Not IsNothing(GroupAM) Then
                For i = 0 To AM_.Length - 1
                    If GroupAM.Contains(AM_(i)) Then AM_(i) = ""
                Next
            End If

            '20201208
            'lets check if the activity is from a date that students 
            Dim psChange(1) As DateTime
            ' StudentsWhoHaveTest gets the first and last date and the From/To periods; with a
            ' recurrence, the range spans everything between the first and last date.
            Dim ppChange(1) As Int32
            psChange(0) = Dates(0)
            psChange(1) = Dates(Dates.Length - 1)
            ppChange(0) = cbFromPer.Text
            ppChange(1) = cbToPer.Text
            ' The returned rows are read only through their AM column.
            Dim dtTestsHeld As DataTable = StudentsWhoHaveTest(psChange, ppChange, ActivityID)
            Dim msg1 As String = ""
            ' The counter is reset so this message has its own limit of 24 names.
            x = 0
            ' Each returned AM still in AM_ is recorded in AM, and its checked class-branch node
            ' adds "class node text + student node text" to the message.
            For Each dr As DataRow In dtTestsHeld.Rows
                If AM_.Contains(dr.Item("AM")) Then
                    If IsNothing(AM) Then ReDim AM(0) Else ReDim Preserve AM(AM.Length)
                    AM(AM.Length - 1) = dr.Item("AM")


                    ' Only checked student nodes under a class are searched, so each student
                    ' appears once.
                    For Each Level_1 As TreeNode In tvStudents.Nodes(0).Nodes
                        For Each Level_2 As TreeNode In Level_1.Nodes
                            For Each AMStud As TreeNode In Level_2.Nodes
                                If AMStud.Checked Then
                                    Dim AMN As String = Strings.Left(AMStud.Text, InStr(AMStud.Text, " ") - 1)

                                    ' The returned AM is compared as text with the number before
                                    ' the first space in the node text.
                                    If AMN = dr.Item("AM") Then
                                        x += 1
                                        If x < 25 Then
                                            msg1 = msg1 + AMStud.Parent.Text + " " + AMStud.Text + vbNewLine
                                        ElseIf x = 25 Then
                                            msg1 = msg1 + "και άλλοι..." + vbNewLine
                                        End If
                                    End If
                                End If
                            Next
                        Next
                    Next

                End If

            Next
            ' Continuing after the warning sets HasTestsAM; refusing shows a second message and
            ' stops the save.
            If msg1 <> "" Then
                msg1 = msg1 & "Οι πιο πάνω μαθητές έχουν διαγώνισμα κατά τη διάρκεια της Δραστηριότητας." & vbNewLine & "Θέλετε σίγουρα να συνεχίσετε με την αποθήκευση;"
                If MsgBox(msg1, MsgBoxStyle.YesNo, "Διαγώνισμα") = MsgBoxResult.No Then
                    MsgBox("Η δραστηριότητα δεν αποθηκεύτηκε.", MsgBoxStyle.OkOnly, "Ακύρωση Αποθήκευσης")
                    Exit Sub

                Else
                    ' Set only when msg1 has text, which happens only after AM got an entry, so AM
                    ' is not Nothing when the rebuild reads it.
                    HasTestsAM = True


                End If
            End If

        End If

        ' ActivityID 0 inserts and any other value updates. Texts typed by the user pass through
        ' SqlText, while ActPeriod, ActDate and AMs are built by this method.
        If ActivityID = 0 Then
            ' cbActName.SelectedValue, the category ID bound by LoadActivity_ThirdName, is written
            ' unquoted as ActCategoryID.
            sqlstring = "INSERT INTO Activities (ActName, ActDesc, ActPeriod, ActDate, ActTmSynd, ActAM, ActRpt, ActRptText, ActRptString, ActTeacherName, ActSupervisor, ActCategory, NonSchoolTime, DDKGrade, IncludeInDDK, AbsenceSetByClassTeacher, ActCategoryID, ActivityLocked) SELECT '" & SqlText(cbActName.Text) & "', '" & SqlText(txtActDesc.Text) & "', '" & ActPeriod & "', '" & ActDate & "', '" & SqlText(Tmsyndrofitis) & "', '" & AMs & "', " & If(cbRpt.Checked = True, 1, 0) & ", '" & SqlText(lblReccurence.Text) & "', '" & SqlText(lblReccurence.Tag) & "', '" & SqlText(TeacherName) & "', '" & SqlText(cbTeachers.Text) & "', '" & SqlText(cbCategory.Text) & "', " & If(chkNonSchoolTime.Checked = True, 1, 0) & ", " & Val(cbDDKGrade.Text) & ", " & If(chkIncludeInDDK.Checked = True, 1, 0) & ", " & If(chkAbsenceSetByClassTeacher.Checked = True, 1, 0) & ", " & cbActName.SelectedValue & ", " & If(chkActivityLocked.Checked = True, 1, 0) & ";"
            ' ActivityID is passed to RunSqlAccessR, and afterwards the code treats it as the new
            ' row's key for the cache row, the ActAM rows and retLastRecID.
            RunSqlAccessR(sqlstring, ActivityID)
            ' Only an insert sets retLastRecID.
            retLastRecID = ActivityID

            ' The cache row mirrors the inserted values, so code reading Activities_
            ' (LoadActivity, the approval query) sees the new activity without a reload.
            Dim r As DataRow = Activities_.NewRow
            r("ActivityID") = ActivityID
            r("ActName") = cbActName.Text
            r("ActDesc") = txtActDesc.Text
            r("ActPeriod") = ActPeriod
            r("ActDate") = ActDate
            r("ActTmSynd") = Tmsyndrofitis
            r("ActAM") = AMs
            r("ActRpt") = If(cbRpt.Checked = True, 1, 0)
            r("ActRptText") = lblReccurence.Text
            r("ActRptString") = lblReccurence.Tag
            r("ActTeacherName") = TeacherName
            r("ActSupervisor") = cbTeachers.Text
            r("ActCategory") = cbCategory.Text
            r("NonSchoolTime") = If(chkNonSchoolTime.Checked = True, 1, 0)
            r("DDKGrade") = Val(cbDDKGrade.Text)
            r("IncludeInDDK") = chkIncludeInDDK.Checked
            r("AbsenceSetByClassTeacher") = chkAbsenceSetByClassTeacher.Checked
            r("ActCategoryID") = cbActName.SelectedValue
            r("ActivityLocked") = chkActivityLocked.Checked
            Activities_.Rows.Add(r)

        Else
            ' The update writes the same fields as the insert, keyed by ActivityID.
            sqlstring = "UPDATE Activities SET ActName = '" & SqlText(cbActName.Text) & "', ActDesc = '" & SqlText(txtActDesc.Text) & "', ActPeriod = '" & ActPeriod & "', ActDate = '" & ActDate & "', ActTmSynd = '" & SqlText(Tmsyndrofitis) & "', ActAM = '" & AMs & "', ActRpt = " & If(cbRpt.Checked = True, 1, 0) & ", ActRptText = '" & SqlText(lblReccurence.Text) & "', ActRptString = '" & SqlText(lblReccurence.Tag) & "', ActTeacherName = '" & SqlText(TeacherName) & "', ActSupervisor = '" & SqlText(cbTeachers.Text) & "', ActCategory = '" & SqlText(cbCategory.Text) & "', NonSchoolTime = " & If(chkNonSchoolTime.Checked = True, 1, 0) & ", DDKGrade = " & Val(cbDDKGrade.Text) & ", IncludeInDDK = " & If(chkIncludeInDDK.Checked = True, 1, 0) & ", AbsenceSetByClassTeacher = " & If(chkAbsenceSetByClassTeacher.Checked = True, 1, 0) & ", ActCategoryID = " & cbActName.SelectedValue & ", ActivityLocked = " & If(chkActivityLocked.Checked = True, 1, 0) & " WHERE ActivityID = " & ActivityID & ";"

            RunSqlAccessR(sqlstring)

            ' Every cached row with this ActivityID gets the same values as the database row.
            Dim strselect As String = "ActivityID = " & ActivityID & ""
            Dim lista As DataRow() = Activities_.Select(strselect)
            For Each dr In lista
                dr.Item("ActName") = cbActName.Text
                dr.Item("ActDesc") = txtActDesc.Text
                dr.Item("ActPeriod") = ActPeriod
                dr.Item("ActDate") = ActDate
                dr.Item("ActTmSynd") = Tmsyndrofitis
                dr.Item("ActAM") = AMs
                dr.Item("ActRpt") = If(cbRpt.Checked = True, 1, 0)
                dr.Item("ActRptText") = lblReccurence.Text
                dr.Item("ActRptString") = lblReccurence.Tag
                dr.Item("ActTeacherName") = TeacherName
                dr.Item("ActSupervisor") = cbTeachers.Text
                dr.Item("ActCategory") = cbCategory.Text
                dr.Item("NonSchoolTime") = If(chkNonSchoolTime.Checked = True, 1, 0)
                dr.Item("DDKGrade") = Val(cbDDKGrade.Text)
                dr.Item("IncludeInDDK") = chkIncludeInDDK.Checked
                dr.Item("ActivityLocked") = chkActivityLocked.Checked
                dr.Item("AbsenceSetByClassTeacher") = chkAbsenceSetByClassTeacher.Checked
                dr.Item("ActCategoryID") = cbActName.SelectedValue
                dr.Item("ActivityLocked") = chkActivityLocked.Checked

            Next
        End If

        ' Existing per-student rows are read before being deleted, so their absence fields can be
        ' written back for students who stay.
        sqlstring = "SELECT * " &
                        "FROM Activities_ActAM " &
                        "WHERE ActivityID = " & ActivityID
        Dim dt11 As DataTable = RunSqlAccessR(sqlstring)

        ' Keyed by ActAM, and the first row for an AM wins; the three dictionaries hold
        ' actAbscent, actAbscentTeacher and AbActDate.
        Dim dictionaryAbsences As New Dictionary(Of String, Boolean)
        Dim dictionaryabsenceTeacher As New Dictionary(Of String, String)
        Dim dictionaryAbsencedate As New Dictionary(Of String, String)
        ' A NULL actAbscentTeacher or AbActDate is stored as "", since DBNull.ToString returns "".
        For Each dr As DataRow In dt11.Rows
            If Not dictionaryAbsences.ContainsKey(dr.Item("ActAM").ToString) Then dictionaryAbsences.Add(dr.Item("ActAM"), dr.Item("actAbscent"))
            If Not dictionaryabsenceTeacher.ContainsKey(dr.Item("ActAM").ToString) Then dictionaryabsenceTeacher.Add(dr.Item("ActAM"), dr.Item("actAbscentTeacher").ToString)
            If Not dictionaryAbsencedate.ContainsKey(dr.Item("ActAM").ToString) Then dictionaryAbsencedate.Add(dr.Item("ActAM"), dr.Item("AbActDate").ToString)
        Next

        ' Every row for the activity is deleted and then rebuilt from the tree, so unticked
        ' students disappear.
        sqlstring = "DELETE FROM Activities_ActAM WHERE ActivityID = " & ActivityID
        RunSqlAccessR(sqlstring)

        ' A single multi-row INSERT is built, with one value tuple per checked class-branch
        ' student.
        sqlstring = "INSERT INTO Activities_ActAM (ActivityID, ActAM, tstWarned, actAbscent, actAbscentTeacher, AbActDate) VALUES "
        ' Only class-branch nodes are visited, so each student is inserted once even though the
        ' alphabetical branch also holds a tick.
        For Each Level_1 As TreeNode In tvStudents.Nodes(0).Nodes
            For Each Level_2 As TreeNode In Level_1.Nodes
                For Each Level_3 As TreeNode In Level_2.Nodes
                    If Level_3.Checked Then
                        Dim AMTmp As String = Strings.Left(Level_3.Text, InStr(Level_3.Text, " ") - 1)
                        Dim weTestTheStudent As Int32 = 0
                        ' tstWarned is 1 only for students the user accepted in the test warning.
                        If HasTestsAM = True Then
                            If AM.Contains(AMTmp) Then
                                weTestTheStudent = 1
                            End If
                        End If
                        ' Students kept from before get their earlier absence flag, teacher and
                        ' date back; new students get 0, "" and "".
                        Dim dicabsenceTmp As Int32 = 0
                        If dictionaryAbsences.ContainsKey(AMTmp) Then
                            If dictionaryAbsences(AMTmp) = True Then dicabsenceTmp = 1
                        End If
                        Dim dicabsenceTmp2 As String = ""
                        If dictionaryabsenceTeacher.ContainsKey(AMTmp) Then
                            dicabsenceTmp2 = dictionaryabsenceTeacher(AMTmp)
                        End If
                        Dim dicabsenceTmp3 As String = ""
                        If dictionaryAbsencedate.ContainsKey(AMTmp) Then
                            dicabsenceTmp3 = dictionaryAbsencedate(AMTmp)
                        End If

                        ' The AM is written unquoted as a number, while the two text fields are
                        ' quoted through SqlText.
                        sqlstring = sqlstring & "(" & ActivityID & ", " & AMTmp & ", " & weTestTheStudent & ", " & dicabsenceTmp & ", '" & SqlText(dicabsenceTmp2) & "', '" & SqlText(dicabsenceTmp3) & "'), "
                    End If
                Next
            Next
        Next
        ' Removes the final ", " after the last tuple.
        sqlstring = Strings.Left(sqlstring, sqlstring.Length - 2)

        RunSqlAccessR(sqlstring)

        ' Runs only after the user agreed to adjust absences in one of the conflict checks.
        If HasTests = True Then
            Dim ActDateNew As String() = Nothing
            Dim ActDates_Join As String

            For Each dte As DateTime In Dates
                If IsNothing(ActDateNew) Then
                    ReDim ActDateNew(0)
                Else
                    ReDim Preserve ActDateNew(ActDateNew.Length)
                End If
                ActDateNew(ActDateNew.Length - 1) = "'" & dte.ToString("yyyy/MM/dd") & "'"
            Next

            ActDates_Join = Join(ActDateNew, ",")
            ' CInt of a VB Boolean gives -1 for True and 0 for False, so an unchecked
            ' class-teacher box writes -1 and a checked one writes 0.
            Dim goneToActivity As Int32 = CInt(chkAbsenceSetByClassTeacher.Checked = False)

            ' Marks every Absence row of the selected AMs on the activity's dates within From to
            ' To; AMs is an unquoted comma list for the IN clause.
            sqlstring = "UPDATE [Absence] SET GoneToActivity = " & goneToActivity & " WHERE AbsenceID IN (SELECT AbsenceID FROM Absence JOIN Students ON Absence.StudentID=Students.StudentID WHERE AbDate IN (" & ActDates_Join & ") AND Period>=" & cbFromPer.Text & " AND Period<=" & cbToPer.Text & " AND AM IN(" & AMs & "))"

            RunSqlAccessR(sqlstring)

            ' Called after the Absence update has been written.
            CopyTableAbsence_()
        End If


        ' Reached only after every write has run, so callers such as btnSaveAndApprove_Click can
        ' rely on it.
        hasErrors = False

        Me.Close()
    End Sub

#End Region

    ''' <summary>
    ''' Shared by the description box and the activity name combo: an apostrophe is blocked as it is
    ''' typed, and backspace (code 8) always passes.
    ''' </summary>
    Private Sub TxtActDesc_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtActDesc.KeyPress, cbActName.KeyPress
        ' Backspace skips the check so deletions are never blocked.
        If Not Asc(e.KeyChar) = 8 Then
            Dim notAllowedChars As String = "'"
            If notAllowedChars.Contains(e.KeyChar.ToString.ToLower()) Then
                MsgBox("Ο χαρακτήρας " & e.KeyChar & " δεν επιτρέπεται να χρησιμοποιηθεί", MsgBoxStyle.Critical, "Μή επιτρεπτός χαρακτήρας")
                ' Chr(0) together with Handled = True drops the keystroke.
                e.KeyChar = Chr(0)
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses CountStudents, so the message counts each checked student once, whichever branch was
    ''' ticked.
    ''' </summary>
    Private Sub SetStudentCountMessage()
        Dim TotalStudents As Int32 = CountStudents()
        If TotalStudents = 0 Then
            lblStudentsInActivity.Text = "Κανένας μαθητής δεν συμμετέχει στη δραστηριότητα"
        Else
            lblStudentsInActivity.Text = "Συμμετέχουν " & TotalStudents & " μαθητές/τριες στη δραστηριότητα."

        End If
    End Sub

    ''' <summary>
    ''' Runs the same period-8 step as Load whenever the date changes; the Contains checks keep the
    ''' items from being added twice.
    ''' </summary>
    Private Sub DtpActDate_ValueChanged(sender As Object, e As EventArgs) Handles dtpActDate.ValueChanged
        Dim d = From Settings In Settings_
            Select SchoolType = Settings.Item("SchoolType")
        Dim dt = From Settings In Settings_
                 Select days8 = Settings.Item("days8")
        Dim dtc As String() = Split(dt(0), ";")
        If Not cbFromPer.Items.Contains(8) Then cbFromPer.Items.Add(8)
        If Not cbToPer.Items.Contains(8) Then cbToPer.Items.Add(8)


    End Sub

    ''' <summary>
    ''' With non-school time on, SaveActivity stores "99;99", skips both conflict checks and does
    ''' not require periods.
    ''' </summary>
    Private Sub ChkNonSchoolTime_CheckedChanged(sender As Object, e As EventArgs) Handles chkNonSchoolTime.CheckedChanged
        cbFromPer.Enabled = Not chkNonSchoolTime.Checked
        cbToPer.Enabled = Not chkNonSchoolTime.Checked
    End Sub


#Region "TREEVIEW"
    ''' <summary>
    ''' Builds the root "Όλοι οι Μαθητές", one "Τάξη X" node for each distinct first character of
    ''' Class, a node for each class under it, and "AM LastName FirstName" student nodes under each
    ''' class. The last child is "Αλφαβητικά", holding every student as "AM LastName FirstName
    ''' (Class)". Classes Α1, Α2 and Β1 give Τάξη Α {Α1, Α2} and Τάξη Β {Β1}.
    ''' </summary>
    Private Sub TreeViewFill()
        Me.Cursor = Cursors.WaitCursor
        Dim sqlstring As String

        Dim studentsWithClass As Int32 = 0
        Dim dt As DataTable
        ' BeginUpdate and EndUpdate hold back redrawing while thousands of nodes may be added.
        tvStudents.BeginUpdate()
        tvStudents.Nodes.Clear()

        Dim u As Integer = 0
        ' Classes come only from students whose AM differs from AM_Kanenas and is at most
        ' AM_Length long.
        sqlstring = "SELECT DISTINCT(Class) FROM Students WHERE AM<>" & AM_Kanenas & " AND LEN(AM)<=" & AM_Length & ""
        dt = RunSqlAccessR(sqlstring)


        'τάξεις
        u = 0

        ' Each pass takes the first remaining class's first character, adds all classes sharing
        ' it, and removes those rows, so the loop ends when dt is empty.
        Do Until dt.Rows.Count <= 0

            ' The root is created on the first pass; if there are no classes, it is created after
            ' the loop instead.
            If u = 0 Then tvStudents.Nodes().Add("Όλοι οι Μαθητές")

            ' u is the index of the grade node being built, so Nodes(u) below is the node just
            ' added.
            Dim Tagmas As String = Strings.Left(dt.Rows(0).Item("Class"), 1)
            tvStudents.Nodes(studentsWithClass).Nodes.Add("Τάξη " & Tagmas)

            ' q runs over a copy so rows can be removed from dt while q is enumerated.
            Dim newDT As DataTable = dt.Copy

            Dim q = From classes In newDT.AsEnumerable
                Where Strings.Left(classes("Class"), 1) = Tagmas
                Select classes.Item("Class")

            Dim l As Integer = 0
            'τμήματα
            For Each stmm As String In q
                ' l counts the class nodes within this grade, so Nodes(l) is the class just added.
                tvStudents.Nodes(studentsWithClass).Nodes(u).Nodes.Add(stmm)
                Dim sarr As DataRow()
                ' Every row for this class is removed from dt, which is what lets the outer loop
                ' end.
                sarr = dt.Select("Class = '" & SqlText(stmm) & "'")
                'αφαίρεση από το πρώτο αντίγραφο dt
                For Each row As DataRow In sarr
                    dt.Rows.Remove(row)
                Next
                'μαθητές
                sqlstring = "SELECT Students.AM, LastName, FirstName FROM Students WHERE Class='" & SqlText(stmm) & "' ORDER BY LastName, FirstName, Students.AM"
                ' The students of each class are sorted by last name, first name and AM.
                Dim dt2 As DataTable = RunSqlAccessR(sqlstring)
                For Each dr As DataRow In dt2.Rows
                    Dim txt As String = dr.Item("AM") & " " & dr.Item("LastName") & " " & dr.Item("FirstName")
                    tvStudents.Nodes(studentsWithClass).Nodes(u).Nodes(l).Nodes.Add(txt)
                Next
                l = l + 1
            Next
            u = u + 1
        Loop

        'αλφαβητικά
        If u = 0 Then tvStudents.Nodes().Add("Όλοι οι Μαθητές")
        ' "Αλφαβητικά" is added after all grades, so its index equals u.
        tvStudents.Nodes(studentsWithClass).Nodes.Add("Αλφαβητικά")
        ' This query filters by AM_Kanenas and AM_Length; each line also shows the class in
        ' brackets.
        sqlstring = "SELECT Students.AM, LastName, FirstName, Class FROM Students WHERE AM<>'" & AM_Kanenas & "' AND len(AM)<=" & AM_Length & " ORDER BY LastName, FirstName, Students.AM"
        dt = RunSqlAccessR(sqlstring)
        For Each dr As DataRow In dt.Rows
            ' The text still starts with "AM " so AfterCheck can pair this node with its
            ' class-branch copy.
            Dim txt As String = dr.Item("AM") & " " & dr.Item("LastName") & " " & dr.Item("FirstName") & " (" & dr.Item("Class") & ")"
            tvStudents.Nodes(studentsWithClass).Nodes(u).Nodes.Add(txt)
        Next

        studentsWithClass = studentsWithClass + 1
        tvStudents.EndUpdate()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Ticks move downward to children, sideways to the same student's copy in the other branch,
    ''' and upward to parents. The handler is detached wherever a change must not spread further.
    ''' </summary>
    Private Sub TvStudents_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles tvStudents.AfterCheck
        Me.Cursor = Cursors.WaitCursor

        ' Ticking the root sets "Αλφαβητικά" directly, with the handler detached so it does not
        ' cascade on its own.
        If e.Node.Text = "Όλοι οι Μαθητές" Then
            For Each n As TreeNode In e.Node.Nodes

                If n.Text = "Αλφαβητικά" Then
                    ' The handler is detached while "Αλφαβητικά" is set, so its own event does not
                    ' run for this change.
                    RemoveHandler tvStudents.AfterCheck, AddressOf TvStudents_AfterCheck
                    n.Checked = e.Node.Checked
                    AddHandler tvStudents.AfterCheck, AddressOf TvStudents_AfterCheck
                End If
            Next
        End If


        ' A node with children passes its state to each child; each child's AfterCheck passes it
        ' further down until the students are reached.
        If e.Node.Nodes.Count > 0 Then

            For Each n As TreeNode In e.Node.Nodes
                n.Checked = e.Node.Checked
            Next

        Else
            ' A leaf is a student; nodeID is the AM before the first space.
            Dim nd As TreeNode = e.Node
            Dim nodeID As String = Strings.Left(nd.Text, InStr(nd.Text, " ") - 1)
            ' A leaf whose great-grandparent is Nothing sits at root, then "Αλφαβητικά", then
            ' student, so its copy is looked for among class-branch students; otherwise the
            ' alphabetical entries are searched.
            If IsNothing(nd.Parent.Parent.Parent) Then
                For Each Level_1 As TreeNode In tvStudents.Nodes(0).Nodes
                    For Each Level_2 As TreeNode In Level_1.Nodes
                        For Each Level_3 As TreeNode In Level_2.Nodes
                            Dim nodeIDtmp As String = Strings.Left(Level_3.Text, InStr(Level_3.Text, " ") - 1)
                            If nodeID = nodeIDtmp Then
                                ' The inequality check stops the two copies from setting each
                                ' other again and again, because each assignment fires AfterCheck
                                ' on the other copy.
                                If Level_3.Checked <> nd.Checked Then
                                    Level_3.Checked = nd.Checked
                                End If
                            End If
                        Next
                    Next
                Next
            Else
                ' Nodes at the second level with no children are the alphabetical entries, matched
                ' by AM.
                For Each Level_1 As TreeNode In tvStudents.Nodes(0).Nodes
                    For Each Level_2 As TreeNode In Level_1.Nodes
                        If Level_2.Nodes.Count = 0 Then
                            Dim nodeIDtmp As String = Strings.Left(Level_2.Text, InStr(Level_2.Text, " ") - 1)
                            If nodeID = nodeIDtmp Then
                                If Level_2.Checked <> nd.Checked Then
                                    Level_2.Checked = nd.Checked
                                End If
                            End If
                        End If
                    Next
                Next
            End If

        End If
        ' Walks up to the root. An unchecked node unchecks its parent, and a parent whose children
        ' are all checked is checked. The handler is detached so parents do not push the state
        ' back down to their other children.
        Dim o As TreeNode = e.Node

        While Not IsNothing(o.Parent)
            ' Unchecking one student unchecks its class, its grade and the root, without unticking
            ' any siblings.
            If Not o.Checked Then
                RemoveHandler tvStudents.AfterCheck, AddressOf TvStudents_AfterCheck
                o.Parent.Checked = False
                AddHandler tvStudents.AfterCheck, AddressOf TvStudents_AfterCheck
            End If

            ' predicate stays True only if every sibling, including this node, is checked.
            Dim predicate As Boolean = True
            For Each Level_1 As TreeNode In o.Parent.Nodes
                predicate = predicate And Level_1.Checked
            Next

            ' Checking the last unchecked student of a class checks the class, and so on upward.
            If predicate Then
                RemoveHandler tvStudents.AfterCheck, AddressOf TvStudents_AfterCheck
                o.Parent.Checked = True
                AddHandler tvStudents.AfterCheck, AddressOf TvStudents_AfterCheck
            End If

            o = o.Parent

        End While
        SetStudentCountMessage()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Depth-first: returns True at the first checked node at any depth, and False once the whole
    ''' subtree has been visited without finding one.
    ''' </summary>
    Private Function AtLeastOneNodeChecked(ByVal tv As TreeNode)
        Dim HasChildNodes As Boolean = False
        Dim flag As Boolean = False

        ' A checked node ends the search before its children are visited.
        If tv.Checked Then
            flag = True
            Return True
        Else
            If tv.Nodes.Count > 0 Then
                For Each nd As TreeNode In tv.Nodes
                    If nd.Checked Then
                        flag = True
                        Return True
                    Else
                        flag = flag Or AtLeastOneNodeChecked(nd)

                    End If
                Next
            End If
            ' True if any branch below found a checked node.
            Return (flag Or HasChildNodes)
        End If

    End Function
#End Region

    ''' <summary>
    ''' Changing the main category rebinds the subcategory list, whose own handler then rebinds the
    ''' activity names.
    ''' </summary>
    Private Sub CbCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbCategory.SelectedIndexChanged
        LoadSubCategories()


    End Sub

    Private Sub CbSubCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbSubCategory.SelectedIndexChanged
        LoadActivity_ThirdName()


    End Sub

    ''' <summary>
    ''' Secondary names under the current main name, with 'Άλλη δραστηριότητα' sorted first by the
    ''' same ' 1' substitution used in LoadCategories.
    ''' </summary>
    Private Sub LoadSubCategories()

        ' The main name goes through SqlText, so names containing quotes still match.
        Dim sqlstring As String =
            "SELECT   (Activity_SecondaryName) FROM Activities_Categories " &
            "WHERE Activity_MainName = '" & SqlText(cbCategory.Text) & "' " &
            "GROUP BY Activity_SecondaryName  " &
            "ORDER BY CASE WHEN Activity_SecondaryName='Άλλη δραστηριότητα' THEN ' 1' ELSE Activity_SecondaryName END ASC"

        Dim dt As DataTable = RunSqlAccessR(sqlstring)
        With cbSubCategory
            .DataSource = dt
            .DisplayMember = "Activity_SecondaryName"
        End With
    End Sub


    ''' <summary>
    ''' Binds the third names with Activities_CategoryID as the value, so cbActName.SelectedValue is
    ''' the ID stored as ActCategoryID.
    ''' </summary>
    Private Sub LoadActivity_ThirdName()

        Dim sqlstring As String =
            "SELECT Activities_CategoryID, Activity_MainName, Activity_SecondaryName, Activity_ThirdName FROM Activities_Categories " &
            "WHERE Activity_MainName = '" & SqlText(cbCategory.Text) & "' " &
            "AND Activity_SecondaryName = '" & SqlText(cbSubCategory.Text) & "'  " &
            "ORDER BY CASE WHEN Activity_ThirdName='Άλλη δραστηριότητα' THEN ' 1' ELSE Activity_ThirdName END ASC"

        Dim dt As DataTable = RunSqlAccessR(sqlstring)

        ' If the first row (sorted first when present) has 'Άλλη δραστηριότητα' at all three
        ' levels, the list is replaced by every category row in the table, so any third name can
        ' be chosen.
        If dt.Rows.Count > 0 Then
            If dt.Rows(0).Item("Activity_MainName") = "Άλλη δραστηριότητα" And dt.Rows(0).Item("Activity_SecondaryName") = "Άλλη δραστηριότητα" And dt.Rows(0).Item("Activity_ThirdName") = "Άλλη δραστηριότητα" Then
                sqlstring =
                    "SELECT Activities_CategoryID, Activity_MainName, Activity_SecondaryName, Activity_ThirdName FROM Activities_Categories " &
                    "ORDER BY CASE WHEN Activity_ThirdName='Άλλη δραστηριότητα' THEN ' 1' ELSE Activity_ThirdName END ASC"

                dt = RunSqlAccessR(sqlstring)
            End If
        End If


        ' ValueMember must be set for SelectedValue to give the category ID rather than the row.
        With cbActName
            .DataSource = dt
            .DisplayMember = "Activity_ThirdName"
            .ValueMember = "Activities_CategoryID"
        End With

    End Sub

    ''' <summary>
    ''' After the modal category editor closes, all three lists are rebound and the previous texts
    ''' and grade index are restored, since rebinding resets them.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Dim f As New FrmActivities_Categories
        f.ShowDialog()
        f.Dispose()
        ' The texts are read after the editor closes but before any rebinding.
        Dim tmpCatText = cbCategory.Text
        Dim tmpSubCatText = cbSubCategory.Text
        Dim tmpThirdCatText = cbActName.Text
        Dim tmpddkGrade = cbDDKGrade.SelectedIndex
        LoadCategories()
        LoadSubCategories()
        LoadActivity_ThirdName()
        cbCategory.Text = tmpCatText
        cbSubCategory.Text = tmpSubCatText
        cbActName.Text = tmpThirdCatText
        cbDDKGrade.SelectedIndex = tmpddkGrade
    End Sub

    ''' <summary>
    ''' When the class teacher is responsible, the supervisor is cleared and cannot be chosen.
    ''' </summary>
    Private Sub ChkAbsenceSetByClassTeacher_CheckedChanged(sender As Object, e As EventArgs) Handles chkAbsenceSetByClassTeacher.CheckedChanged
        cbTeachers.Enabled = Not chkAbsenceSetByClassTeacher.Checked
        If chkAbsenceSetByClassTeacher.Checked = True Then
            cbTeachers.SelectedIndex = -1
            lblTeacherName.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Picking an activity name sets the main and secondary names to match its row, then rebuilds
    ''' the grade choices from that triple's ddkGrade list.
    ''' </summary>
    Private Sub CbActName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbActName.SelectedIndexChanged
        Dim sqlstring As String
        Dim dt As DataTable
        Try
            ' Any exception in this lookup, such as a SelectedValue that cannot become a String,
            ' is caught and ignored, leaving the texts as they were.
            Dim id As String = cbActName.SelectedValue
            sqlstring =
          "SELECT Activities_CategoryID, Activity_MainName, Activity_SecondaryName, Activity_ThirdName, ddkGrade FROM Activities_Categories " &
          "WHERE Activities_CategoryID=" & id


            dt = RunSqlAccessR(sqlstring)

            ' Only an exact single match changes the other combos.
            If dt.Rows.Count = 1 Then
                ' The subcategory handler is detached so setting the secondary name does not
                ' rebind the list this handler is working on.
                RemoveHandler cbSubCategory.SelectedIndexChanged, AddressOf CbSubCategory_SelectedIndexChanged
                cbCategory.Text = dt.Rows(0).Item("Activity_MainName")
                cbSubCategory.Text = dt.Rows(0).Item("Activity_SecondaryName")
                AddHandler cbSubCategory.SelectedIndexChanged, AddressOf CbSubCategory_SelectedIndexChanged
                cbActName.Text = dt.Rows(0).Item("Activity_ThirdName")
            End If
        Catch ex As Exception

        End Try


        ' The current texts are read after any correction above, so the grade lookup uses the
        ' triple now shown.
        Dim MainName As String = cbCategory.Text
        Dim SecondaryName As String = cbSubCategory.Text
        Dim ThirdName As String = cbActName.Text

        ' ddkGrade is a comma list such as "0,2,4"; it stays Nothing when the triple is missing or
        ' its value is DBNull.
        Dim ddkGrade As String() = Nothing
        sqlstring = "SELECT ddkGrade " &
          "FROM Activities_Categories " &
          "WHERE Activity_MainName='" & SqlText(MainName) & "' AND Activity_SecondaryName='" & SqlText(SecondaryName) & "' AND Activity_ThirdName='" & SqlText(ThirdName) & "'"

        dt = RunSqlAccessR(sqlstring)
        If dt.Rows.Count > 0 Then
            If Not IsDBNull(dt.Rows(0).Item("ddkGrade")) Then
                ddkGrade = Split(dt.Rows(0).Item("ddkGrade"), ",")
            End If

        End If
        ' The list always starts with 0, and each listed value other than 0 follows: "0,2,4" gives
        ' 0, 2 and 4.
        cbDDKGrade.Items.Clear()
        cbDDKGrade.Items.Add(0)
        If Not IsNothing(ddkGrade) Then
            ' An entry that cannot be compared with 0 throws, is caught, and is skipped.
            For Each g In ddkGrade
                Try
                    If g <> 0 Then cbDDKGrade.Items.Add(g)
                Catch ex As Exception

                End Try
            Next
        End If
        cbDDKGrade.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Widens the drop-down to the widest text in column 1 of the bound rows plus 100 pixels; the
    ''' width never shrinks, and any failure leaves it unchanged.
    ''' </summary>
    Private Sub cbActName_DropDown(sender As Object, e As EventArgs) Handles cbActName.DropDown
        Dim senderComboBox As ComboBox = CType(sender, ComboBox)
        Dim width As Integer = senderComboBox.DropDownWidth
        Dim g1 As Graphics = senderComboBox.CreateGraphics
        Dim f1 As Font = senderComboBox.Font
        Try
            ' Items are expected to be DataRowView rows; column 1 is the second column of the
            ' bound query.
            For Each dr As DataRowView In CType(sender, ComboBox).Items
                Dim newWidth As Integer = CType(g1.MeasureString(dr(1), f1).Width, Int32)
                newWidth = newWidth + 100

                ' Only a larger measured width replaces the current one.
                If width < newWidth Then width = newWidth
            Next
            senderComboBox.DropDownWidth = width
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Saves first and continues only when SaveActivity reports success and ActivityID is nonzero,
    ''' which after an insert is the new row's key.
    ''' </summary>
    Private Sub btnSaveAndApprove_Click(sender As Object, e As EventArgs) Handles btnSaveAndApprove.Click

        Dim hasErrors As Boolean = True
        SaveActivity(hasErrors)


        If hasErrors = False Then
            ' A failed or cancelled save leaves hasErrors True, and nothing is sent for approval.
            If ActivityID <> 0 Then
                Dim modification As Boolean = True
                Dim appRequestTitle As String = "Αυτόματα με τη Δημιουργία"
                Dim appRequestBody As String = TeacherName

                ' Approval rows whose activity no longer exists are deleted before the lookup.
                Dim sqlstring As String = "DELETE FROM Activities_ddk_Approve WHERE ActivityID NOT IN (SELECT ActivityID FROM Activities)"
                RunSqlAccessR(sqlstring)

                sqlstring = "SELECT * FROM Activities_ddk_Approve"

                Dim dt_ddk As DataTable = RunSqlAccessR(sqlstring)
                ' A left join of the cached activities with the approval rows, limited to this
                ' ActivityID when IncludeInDDK is true. It yields the approval row's ID, or -1
                ' when the activity has no approval row.
                Dim preq = From Activity In Activities_ _
                    Group Join ddk In dt_ddk.AsEnumerable On Activity("ActivityID") Equals ddk("ActivityID") _
                    Into Group _
                    From p In Group.DefaultIfEmpty _
                    Where Activity.Item("IncludeInDDK") And Activity("ActivityID") = ActivityID _
                    Order By Activity("ActDate") Select sel = If(p Is Nothing, -1, p("Activities_ddk_ApproveID"))
                ' Stays -1 when the activity is not included in DDK, since the query then returns
                ' nothing.
                Dim fromskipitems As Integer = -1
                If preq.Count > 0 Then fromskipitems = preq.FirstOrDefault


                ' UpdateApproval receives modification True, the fixed title, the teacher's name
                ' as body, the activity and the found approval ID.
                frmActivities_Approve.UpdateApproval(modification, appRequestTitle, appRequestBody, ActivityID, fromskipitems)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Reruns the same duty and privilege test as Load. For qualifying users, Save-and-Approve
    ''' follows the include checkbox whatever the ActivityID; for other users it is left as it is.
    ''' </summary>
    Private Sub chkIncludeInDDK_CheckedChanged(sender As Object, e As EventArgs) Handles chkIncludeInDDK.CheckedChanged

        Dim ddkInclude As Boolean = False
        Dim sqlString As String = "SELECT * FROM tblExtraDuties WHERE dtApproved=1 AND dtTeacherName='" & SqlText(TeacherName) & "' AND (dtType=1 OR dtType=16 OR dtType=13)"
        Dim dt_1 As DataTable = RunSqlAccessR(sqlString)
        If dt_1.Rows.Count > 0 Or UserPrivilages() = 0 Then ddkInclude = True

        ' The button is shown while the box is checked and hidden when it is cleared.
        If ddkInclude Then
            btnSaveAndApprove.Visible = chkIncludeInDDK.Checked

        End If
    End Sub
End Class
