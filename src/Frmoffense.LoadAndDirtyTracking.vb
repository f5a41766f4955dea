' Drives the offence entry form. On load it aligns the date pickers with the server date and
' either loads an existing offence or shows today's date for a new one. It then uses the offence's
' saved state, the user's privileges, the teacher's approved extra duties and a settings flag to
' decide whether the record is read-only and which editing and punishment buttons appear.
' SetReadOnly and AddDirtyEvent both walk the whole control tree recursively: the first locks
' inputs, and the second hooks change events to SetIsDirty. Change tracking is attached only at
' the very end of Load, so filling the controls while loading does not mark the form dirty, and
' FormClosing asks for confirmation while is_Dirty is set.
Partial Public Class Frmoffense
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by SetIsDirty on any tracked control change; FormClosing reads it to decide whether to
    ''' ask before closing.
    ''' </summary>
    Public is_Dirty As Boolean = False
    Public auto As Boolean = False
    ''' <summary>
    ''' One-shot suppression switch: setting it False makes the next SetIsDirty call skip marking
    ''' the form, after which SetIsDirty turns it back on.
    ''' </summary>
    Dim AllowSetDirty As Boolean = True
    ''' <summary>
    ''' -1 means a new, unsaved offence; Load uses this to choose between LoadOffence and showing
    ''' today's date, and to enable deletion.
    ''' </summary>
    Public OffenceID As Integer = -1
    Dim LastRecID As Integer = 0
    Dim OffenceDetailsHasMorePages As Boolean = False
    Dim OffenceDetailsPageNo As Integer = 1
    Dim OffenceDetailsStringLength As Integer = 0
    Dim OffencePunishmentHasMorePages As Boolean = False
    Dim OffencePunishmentPageNo As Integer = 1
    Dim OffencePunishmentStringLength As Integer = 0
    Dim OffenceStudentsHasMorePages As Boolean = False
    Dim OffenceStudentsNo As Integer = 0
    Dim OffenceStudentsPageNo As Integer = 1
    Dim PunishedStudentsSet As Integer = 0

    ''' <summary>
    ''' The string id is converted to the integer field, so callers pass "-1" for a new offence.
    ''' </summary>
    Public Sub New(ByVal OffID As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        OffenceID = OffID
    End Sub

    ''' <summary>
    ''' Reads two period lists and a day list from the first row returned by the DecideOrario
    ''' procedure, then keeps the eight-period table if the weekday of dtOfDate is listed in days8,
    ''' otherwise the seven-period one.
    ''' </summary>
    Private Sub DecideOrario()

        Dim sql As String = "EXEC DecideOrario"

        Dim tbl As DataTable = RunSqlAccessR(sql, -10, 0)

        'create tables for w-th time-table
        Dim orario0(6, 1) As String
        Dim cntr As Integer = 0
        ' Each per7 item is split on a hyphen into two parts stored in columns 0 and 1, so per7
        ' must hold at most seven items, each containing a hyphen, or the array indexing throws.
        Dim s() As String = Split(CStr(tbl.Rows(0)("per7")), ";")
        For Each Item As String In s
            Dim aas() As String = Split(Item, "-")
            orario0(cntr, 0) = aas(0)
            orario0(cntr, 1) = aas(1)
            cntr += 1
        Next
        ' Bounds (7, 1) give eight rows, matching the eight periods expected from per8.
        Dim orario1(7, 1) As String
        cntr = 0
        s = Split(CStr(tbl.Rows(0)("per8")), ";")
        For Each Item As String In s
            Dim aas() As String = Split(Item, "-")
            orario1(cntr, 0) = aas(0)
            orario1(cntr, 1) = aas(1)
            cntr += 1
        Next
        ' The day names are compared with GetDayNameByDate's output, so both must use the same
        ' spelling.
        Dim Days1 = Split(CStr(tbl.Rows(0)("days8")), ";")
        If Days1.Contains(GetDayNameByDate(dtOfDate.Value)) Then
            orario = orario1
        Else
            orario = orario0
        End If
        ' Length counts every cell of the two-column array, so halving it gives the number of
        ' periods: the 8 by 2 table has 16 cells, giving 8, and the 7 by 2 table gives 7.
        NoOfPer = Int(orario.Length / 2)
    End Sub

    ''' <summary>
    ''' Marks the form as changed and appends "(*)" to the title, checking the last three characters
    ''' so repeated events add it only once.
    ''' </summary>
    Private Sub SetIsDirty(ByVal sender As Object, ByVal e As System.EventArgs)
        If (AllowSetDirty) Then
            is_Dirty = True
            If Strings.Right(Me.Text, 3) <> "(*)" Then Me.Text = Me.Text & "(*)"
        End If

        ' Resetting here on every call is what limits a False AllowSetDirty to a single ignored
        ' event.
        AllowSetDirty = True

    End Sub

    ''' <summary>
    ''' Recursively attaches SetIsDirty to the change event of every supported input type; calling
    ''' it twice would attach each handler twice.
    ''' </summary>
    Private Sub AddDirtyEvent(ByVal ctrl As Control)
        For Each cc As Control In ctrl.Controls
            If TypeOf cc Is TextBox Then
                Dim TxtBx = CType(cc, TextBox)
                ' Text boxes also get the Txt_KeyPress handler here, so it is only active on text
                ' boxes that exist when this runs.
                AddHandler TxtBx.TextChanged, AddressOf SetIsDirty
                AddHandler TxtBx.KeyPress, AddressOf Txt_KeyPress
            End If
            If TypeOf cc Is DataGridView Then
                Dim DGdView = CType(cc, DataGridView)
                AddHandler DGdView.CellValueChanged, AddressOf SetIsDirty
            End If
            If TypeOf cc Is ComboBox Then
                Dim Cmb = CType(cc, ComboBox)
                ' A selection change can raise both events, which is harmless because SetIsDirty
                ' only sets a flag and adds the title mark once.
                AddHandler Cmb.SelectedIndexChanged, AddressOf SetIsDirty
                AddHandler Cmb.TextChanged, AddressOf SetIsDirty
            End If
            If TypeOf cc Is CheckBox Then
                Dim ChkBx = CType(cc, CheckBox)
                AddHandler ChkBx.CheckedChanged, AddressOf SetIsDirty
            End If
            If TypeOf cc Is DateTimePicker Then
                Dim DTP = CType(cc, DateTimePicker)
                AddHandler DTP.ValueChanged, AddressOf SetIsDirty
            End If
            If TypeOf cc Is CheckedListBox Then
                Dim ChkdLstBx = CType(cc, CheckedListBox)
                AddHandler ChkdLstBx.ItemCheck, AddressOf SetIsDirty
            End If

            ' Recursion reaches controls nested inside panels, group boxes and tab pages.
            If cc.Controls.Count > 0 Then
                AddDirtyEvent(cc)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Answering No to the unsaved-changes prompt cancels the close; a clean form closes without
    ''' asking.
    ''' </summary>
    Private Sub Frmoffense_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If is_Dirty Then
            If MsgBox("Υπάρχουν αλλαγές που δεν έχουν αποθηκευτεί." + vbNewLine + "Σίγουρα θέλετε να κλείσετε το παράθυρο χωρίς να αποθηκευτούν οι αλλαγές;", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Αποθήκευση") = MsgBoxResult.No Then
                e.Cancel = True
            End If
        End If
    End Sub


    ''' <summary>
    ''' Pickers already on the server's date keep their time; any other picker is reset to the
    ''' server's current date and time.
    ''' </summary>
    Private Sub Frmoffense_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'set the date and time to current date and time if they are not already.
        If dtOfDate.Value.ToString("yyyy/MM/dd") <> GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") Then dtOfDate.Value = GetDateTimeFromSQLServer()
        If dtOfTime.Value.ToString("yyyy/MM/dd") <> GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") Then dtOfTime.Value = GetDateTimeFromSQLServer()
        If dtPun_ContactDate.Value.ToString("yyyy/MM/dd") <> GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") Then dtPun_ContactDate.Value = GetDateTimeFromSQLServer()
        If dtPun_ContactTime.Value.ToString("yyyy/MM/dd") <> GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") Then dtPun_ContactTime.Value = GetDateTimeFromSQLServer()

        cmdEnableEditing.Visible = False
        cmdPunish.Visible = False

        Dim sql As String
        Dim tbl As DataTable
        Dim frmv As New frmViewEditOffences(-1)

        'show the name of the teacher
        lblTeacher.Text = TeacherName

        'if is a new record show the date of the day, else load the offence details
        If OffenceID <> -1 Then
            LoadOffence()
        Else
            lblDate.Text = GetDateTimeFromSQLServer.ToString("dddd, dd MMMM yyyy")
        End If

        ' Provisional value; for an existing offence it is overridden below by the temporary-save
        ' state.
        cmdDelete.Enabled = OffenceID <> -1

        Dim WasTempSaved As Boolean = False
        'find if offence is saved
        If OffenceID <> -1 Then


            sql = "SELECT ofSavedTemp FROM tblOffences WHERE OffenceID=" & OffenceID & ";"

            tbl = RunSqlAccessR(sql, -10, 0)
            ' Only a temporarily saved offence stays editable, so a permanently saved one disables
            ' saving and deletion and locks all inputs.
            WasTempSaved = tbl.Rows(0)("ofSavedTemp")
            cmdDelete.Enabled = WasTempSaved
            cmdSave.Enabled = WasTempSaved
            cmdTempSave.Enabled = WasTempSaved

            SetReadOnly(Me, Not WasTempSaved)

            'Έλεγχος αν υπάρχει το πεδίο "Έχει Τυποθεί Προσωρινά" για να μη διαβάσουμε ένχο που έχει αποθηκευθεί μόνιμα



            'Εμφάνιση επιλογής εγγραφής της υποχρέωσης που έχει δοθεί στον συγκεκριμένο εκπαιδευτικό
            'η επιλογή εμφανίζεται πάντα με την προϋπόθεση ότι ο εκπαιδευτικός δεν έχει δικαιιώματα επόπτη
            '---------------------------------------------------------------------------------------------------------------------------------------------------
            sql = "SELECT userPrivilages FROM tblUsers WHERE xGUID='" & Replace(My.Settings.xGUID, "'", "''") & "'"

            tbl = RunSqlAccessR(sql, -10, 0)
            ' Both checks must pass: the stored privilege below 5 and UserPrivilages() at most 3,
            ' on a record that is not temp-saved. Otherwise the path below checks duty-teacher and
            ' reporting-teacher rights instead.
            If tbl.Rows(0)("userPrivilages") < 5 And Not WasTempSaved And UserPrivilages() <= 3 Then
                'show buttons that allow assignments of the offence and fill missing data
                cmdEnableEditing.Visible = True
                cmdPunish.Visible = True
                llblOffence_Assign.Visible = True
            Else

                'second check if isclassteacher or duty teacher
                '---------------------------------------------------------------------------------------------------------------------------------------------------
                'Find Students added in offence
                sql = "SELECT ofStudentID FROM tblOffences_Students WHERE of_st_OffenceID=" & OffenceID & ";"
                tbl = RunSqlAccessR(sql, -10, 0)
                Dim StudentArr() As String
                Dim idx As Integer = 0
                ' The array grows one slot per row, so it stays Nothing when the offence has no
                ' students and the class checks below are skipped.
                For Each row As DataRow In tbl.Rows
                    ReDim Preserve StudentArr(idx)
                    StudentArr(idx) = row("ofStudentID")
                    idx += 1
                Next

                'Checks if students table has been filled correctly
                If Not IsNothing(StudentArr) Then

                    'fill a list with all classes of students of the specific offence
                    Dim ClassString As List(Of Object) = (From Students In Students_
                                                         Where StudentArr.Contains(Students.Item("StudentID"))
                                                         Select Students("Class")).Distinct.ToList

                    'check if teacher is duty teacher
                    '----------------------------------------------------------------------------------------------------
                    'Variables used in this check
                    'class teacher in "dtClass", teachers name in "dtTeacherName", type of duty in "dtType"
                    sql = "SELECT * FROM tblExtraDuties WHERE dtApproved=1;"
                    ' Only approved duties are loaded, and the result is kept in tblExtraDuties_
                    ' rather than a local.
                    tblExtraDuties_ = RunSqlAccessR(sql, -10, 0)

                    ' Matches duties whose class is one of the offence's student classes and whose
                    ' teacher name equals the logged-in teacher.
                    Dim TeacherDuties = (From ExtraDuty In tblExtraDuties_
                               Where ClassString.Contains(ExtraDuty.Item("dtClass")) AndAlso ExtraDuty.Item("dtTeacherName").ToString() = TeacherName
                               Select dtClass = ExtraDuty("dtClass"), dtTeacherName = ExtraDuty("dtTeacherName"), dtType = ExtraDuty("dtType"))

                    'If Database Has Record then show buttons or else do not.
                    If TeacherDuties.Count > 0 Then
                        'Show Buttons and Links.
                        cmdEnableEditing.Visible = True
                        cmdPunish.Visible = True
                        llblOffence_Assign.Visible = True
                    End If

                    '----------------------------------------------------------------------------------------------------
                    'Fianlly check if teacher is classteacher
                    'added code to disable for classteacher on BD request
                    sql = "SELECT OffenceDisablePMByKataggellonBD FROM Settings"
                    tbl = RunSqlAccessR(sql, -10, 0)
                    Dim OffDisablePMByKat As Boolean = False
                    ' A NULL setting is treated as False, so the reporting-teacher check runs
                    ' unless the flag is explicitly set.
                    If Not IsDBNull(tbl.Rows(0)("OffenceDisablePMByKataggellonBD")) Then
                        If tbl.Rows(0)("OffenceDisablePMByKataggellonBD") Then OffDisablePMByKat = True
                    End If
                    If Not OffDisablePMByKat Then
                        ' A returned row means the current teacher is the one who recorded this
                        ' offence.
                        sql = "SELECT * FROM [tblOffences] WHERE OffenceID=" & OffenceID & " AND ofTeacherName='" & Replace(TeacherName, "'", "''") & "'"
                        tbl = RunSqlAccessR(sql, -10, 0)

                        If tbl.Rows.Count > 0 And UserPrivilages() < 5 Then
                            'Show Buttons and Links.
                            cmdEnableEditing.Visible = True
                            cmdPunish.Visible = True
                            llblOffence_Assign.Visible = True
                        End If
                    End If
                    ' When no rule above granted rights, the punishment can still be viewed once
                    ' no student's punishment is left in a temporary state.
                    If cmdPunish.Visible = False Then
                        Dim Avla As Boolean = True
                        For Each MyStudent As String In StudentArr
                            sql = "SELECT ofPun_SavedTemp FROM tblOffences_Students WHERE of_st_OffenceID = " & OffenceID & " AND ofStudentID = " & MyStudent & ";"
                            tbl = RunSqlAccessR(sql, -10, 0)
                            ' ANDs over all students: one student with ofPun_SavedTemp set makes
                            ' Avla False and keeps the button hidden.
                            Avla = Avla And Not tbl.Rows(0)("ofPun_SavedTemp")
                        Next
                        If Avla Then
                            cmdPunish.Visible = True
                            cmdPunish.Text = "Εμφάνιση Ποινής"
                        End If
                    End If
                End If

            End If

        End If

        'autocomplete on offence
        sql = "SELECT DISTINCT OffenceName FROM tblOffences;"
        tbl = RunSqlAccessR(sql, -10, 0)
        txtOffenceName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        txtOffenceName.AutoCompleteSource = AutoCompleteSource.CustomSource
        ' Distinct past offence names become the suggestion list for the offence name box.
        Dim Stmp = From row As DataRow In tbl.Rows
                   Select CStr(row.Item("OffenceName"))
        txtOffenceName.AutoCompleteCustomSource.AddRange(
        Stmp.ToArray)

        'Check for changes
        AddDirtyEvent(Me)
    End Sub

    ''' <summary>
    ''' Recursively locks (True) or unlocks (False) inputs. Check boxes stay enabled but stop
    ''' toggling via AutoCheck, while pickers, combo boxes and checked lists are disabled.
    ''' </summary>
    Private Sub SetReadOnly(ByVal ctrl As Control, ByVal boo As Boolean)
        For Each cc As Control In ctrl.Controls
            If TypeOf cc Is TextBox Then
                Dim TxtBx = CType(cc, TextBox)
                TxtBx.ReadOnly = boo
            End If
            If TypeOf cc Is DataGridView Then
                Dim DGdView = CType(cc, DataGridView)
                DGdView.ReadOnly = boo
                ' Locking removes the dgvStudents click handler and hides the link for other
                ' students; passing False does not re-add or re-show them.
                If boo Then
                    RemoveHandler dgvStudents.CellClick, AddressOf DgvStudents_CellClick
                    llblOtherStudents.Visible = False
                End If
            End If
            If TypeOf cc Is CheckBox Then
                ' chkContactParents is left untouched, so it stays clickable on a locked record.
                If cc.Name = "chkContactParents" Then
                Else
                    Dim ChkBx = CType(cc, CheckBox)
                    ChkBx.AutoCheck = Not boo
                End If

            End If
            If TypeOf cc Is DateTimePicker Then
                Dim DTP = CType(cc, DateTimePicker)
                DTP.Enabled = Not boo
            End If
            If TypeOf cc Is ComboBox Then
                Dim Cmb = CType(cc, ComboBox)
                Cmb.Enabled = Not boo
            End If
            If TypeOf cc Is CheckedListBox Then
                Dim ChkdLstBx = CType(cc, CheckedListBox)
                ChkdLstBx.Enabled = Not boo
            End If

            If cc.Controls.Count > 0 Then
                SetReadOnly(cc, boo)
            End If
        Next
    End Sub

End Class
