''' <summary>
''' Shows, for the chosen date, which class or co-taught group, subject, room and teacher students
''' have, reading the shared Students_, StudentChoices_ and TimeTable_ tables. Three radio-button
''' modes choose the students: a whole class for one period, one student picked by class, or
''' students found by AM or name text. Each mode's picker handler collects a list of AM values and
''' passes it to LoadDgv, which builds a table and binds it to DataGridView1. The checked mode also
''' hooks its own handler to the period combo and the date picker, so changing either reruns that
''' mode's query. Load fills the combos with their change handlers detached, then reattaches them
''' and selects first items so the first load happens.
''' </summary>
Public Class FrmTTStudents

    ''' <summary>
    ''' Focusing the class combo switches to class mode, whose CheckedChanged handler then wires the
    ''' period and date refreshes.
    ''' </summary>
    Private Sub CmbClass_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbClass.GotFocus
        Me.rbClass.Checked = True
    End Sub
    ''' <summary>
    ''' Focusing either the student-mode class picker or its student picker selects student mode.
    ''' </summary>
    Private Sub CmbStudent_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbStudent.GotFocus, cmbClassB.GotFocus
        Me.rbStudent.Checked = True
    End Sub
    Private Sub FrmStudents_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Comparing only the formatted day ignores time of day, so the picker is reset to the
        ' server date only when the calendar day differs.
        If Me.DateTimePicker1.Value.ToString("yyyy/MM/dd") <> GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") Then Me.DateTimePicker1.Value = GetDateTimeFromSQLServer()
        ' Setting DataSource and SelectedIndex raises SelectedIndexChanged, which would run
        ' queries against half-built lists, so these handlers stay off until binding is done.
        RemoveHandler cmbClass.SelectedIndexChanged, AddressOf CmbClass_SelectedIndexChanged
        RemoveHandler cmbClassB.SelectedIndexChanged, AddressOf CmbClassB_SelectedIndexChanged
        RemoveHandler cmbStudentname.SelectedIndexChanged, AddressOf CmbStudentname_SelectedIndexChanged
        Dim dtClasses As DataTable
        ' Distinct, non-empty class names in sorted order become a one-column table for the
        ' class-mode combo.
        Dim q = From Students In Students_ _
                  Where Students("Class").ToString.Length > 0 _
                    Order By Students("Class") _
                    Select Students("Class") _
                    Distinct
        dtClasses = New DataTable
        dtClasses.Columns.Add("Class", Type.GetType("System.String"))
        For Each clss In q
            Dim drClasses As DataRow
            drClasses = dtClasses.NewRow
            drClasses("Class") = clss
            dtClasses.Rows.Add(drClasses)
        Next
        With Me.cmbClass
            .DataSource = dtClasses
            .DisplayMember = "Class"
            .ValueMember = "Class"
            .SelectedIndex = -1
        End With
        ' The same list goes into a separate DataTable because two combos bound to one list in one
        ' binding context share a current position, so picking a class in one would move the
        ' other.
        q = From Students In Students_ _
                  Where Students("Class").ToString.Length > 0 _
                    Order By Students("Class") _
                    Select Students("Class") _
                    Distinct
        dtClasses = New DataTable
        dtClasses.Columns.Add("Class", Type.GetType("System.String"))
        For Each clss In q
            Dim drClasses As DataRow
            drClasses = dtClasses.NewRow
            drClasses("Class") = clss
            dtClasses.Rows.Add(drClasses)
        Next
        With Me.cmbClassB
            .DataSource = dtClasses
            .DisplayMember = "Class"
            .ValueMember = "Class"
            .SelectedIndex = -1
        End With
        Dim dtPeriods As DataTable
        ' Periods come from every timetable row regardless of day; the first is selected only when
        ' any exist, and an empty period combo blocks class-mode loading.
        Dim q1 = From TimeTable In TimeTable_ _
                           Order By TimeTable("Period") _
                           Select TimeTable("Period") _
                           Distinct
        dtPeriods = New DataTable
        dtPeriods.Columns.Add("Period", Type.GetType("System.String"))
        For Each prd In q1
            Dim drPeriods As DataRow
            drPeriods = dtPeriods.NewRow
            drPeriods("Period") = prd
            dtPeriods.Rows.Add(drPeriods)
        Next
        If dtPeriods.Rows.Count > 0 Then
            With Me.cmbPeriod
                .DataSource = dtPeriods
                .DisplayMember = "Period"
                .ValueMember = "Period"
                .SelectedIndex = 0
            End With
        End If
        ' A positive period from FrmLogin.CalcPeriod replaces the default first period; zero or
        ' less keeps it.
        Dim prd1 As Integer = FrmLogin.CalcPeriod()
        If prd1 > 0 Then Me.cmbPeriod.Text = prd1
        ' The name picker lists every student, with the display text made of class, last name and
        ' first name joined by spaces, and AM as the value that its handler writes into txtAM.
        Dim q2 = From Students In Students_ _
            Order By Students("LastName"), Students("FirstName"), Students("Class") _
            Select AM = Students("AM"), [Class] = Students("Class"), LastName = Students("LastName"), FirstName = Students("FirstName")
        Dim dtStudents As DataTable
        dtStudents = New DataTable
        dtStudents.Columns.Add("AM", Type.GetType("System.String"))
        dtStudents.Columns.Add("FullName", Type.GetType("System.String"))
        For Each st In q2
            Dim drStudents As DataRow
            drStudents = dtStudents.NewRow
            drStudents("AM") = st.AM
            drStudents("FullName") = st.Class & " " & st.LastName & " " & st.FirstName
            dtStudents.Rows.Add(drStudents)
        Next
        With Me.cmbStudentname
            .DataSource = dtStudents
            .DisplayMember = "FullName"
            .ValueMember = "AM"
            .SelectedIndex = -1
        End With
        ' The handlers are reattached before the selections below so that those selections fire
        ' them and load the grid.
        AddHandler Me.cmbClass.SelectedIndexChanged, AddressOf CmbClass_SelectedIndexChanged
        AddHandler Me.cmbClassB.SelectedIndexChanged, AddressOf CmbClassB_SelectedIndexChanged
        AddHandler Me.cmbStudentname.SelectedIndexChanged, AddressOf CmbStudentname_SelectedIndexChanged
        If Me.cmbClass.Items.Count > 0 Then Me.cmbClass.SelectedIndex = 0
        ' cmbClassB must be selected before cmbStudent is checked, because cmbClassB's handler is
        ' what fills cmbStudent; until then cmbStudent has no items.
        If Me.cmbClassB.Items.Count > 0 Then Me.cmbClassB.SelectedIndex = 0
        If Me.cmbStudent.Items.Count > 0 Then Me.cmbStudent.SelectedIndex = 0
    End Sub
    Private Sub CmbStudent_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbStudent.SelectedIndexChanged
        ' Both class and student text are required; this also runs on period or date changes while
        ' student mode is checked, so an empty picker then raises the message.
        If Me.cmbClassB.Text <> "" And Me.cmbStudent.Text <> "" Then
            ' SelectedValue holds the AM; querying Students_ again turns it into the list of AM
            ' objects that LoadDgv's Contains test expects.
            Dim q = (From st In Students_ _
                       Where st("AM") = Me.cmbStudent.SelectedValue.ToString Select st("AM")).ToList
            LoadDgv(q)
        Else
            MsgBox("Παρακαλώ συμπληρώστε Τμήμα και Όνομα Μαθητή", , "Συμπληρώστε όλα τα στοιχεία")
        End If
    End Sub
    ''' <summary>
    ''' Also attached to the period combo and date picker while class mode is checked; the grid is
    ''' cleared first so stale rows are not left showing when no load happens.
    ''' </summary>
    Private Sub CmbClass_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbClass.SelectedIndexChanged
        Me.Cursor = Cursors.WaitCursor
        Me.DataGridView1.DataSource = Nothing
        If Me.cmbPeriod.Text <> "" And Me.cmbClass.Text <> "" Then
            Dim q = (From st In Students_ _
                       Where st("Class") = cmbClass.Text Select st("AM")).ToList
            LoadDgv(q)
        End If
        ' The warnings only appear while the class combo is enabled.
        If Me.cmbClass.Text = "" And Me.cmbClass.Enabled Then MsgBox("Παρακαλώ επιλέξτε τμήμα.", , "Warning")
        If Me.cmbPeriod.Text = "" And Me.cmbClass.Enabled Then MsgBox("Παρακαλώ επιλέξτε περίοδο.", , "Warning")
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Takes a list of AM values and shows what those students have on the picker's weekday. The
    ''' period filter applies only in class mode, while the two student modes list the whole day.
    ''' Rows come from the student's own class and from their recorded choices, can be overwritten
    ''' by matches from long-AM students, and are laid out according to the checked mode.
    ''' </summary>
    Private Sub LoadDgv(ByVal AMs As List(Of Object))
        Me.Cursor = Cursors.WaitCursor
        Dim culture As New System.Globalization.CultureInfo("el-Gr", True)
        Me.DataGridView1.DataSource = Nothing
        Dim day As String = DateTimePicker1.Value.ToShortDateString
        Dim thedate As Date = DateTimePicker1.Value.Date

        ' Weekday with Sunday first returns 1 to 7 and DayNames starts at Sunday, so d - 1 indexes
        ' it; a Monday gives 2, so DayNames(1), the Greek name for Monday. TimeTable_ Day values
        ' must use that spelling for any row to match.
        Dim d As Integer = Weekday(CDate(day), FirstDayOfWeek.Sunday)
        Dim DayName As String = culture.DateTimeFormat.DayNames(d - 1)

        ' x0 holds the timetable rows for the day and period whose TmSynd equals the student's own
        ' class.
        Dim x0 = (From tt In TimeTable_ Join st In Students_ _
                  On tt("TmSynd") Equals st("Class") _
                  Where tt("Day") = DayName And tt("Period") = cmbPeriod.Text _
                  And AMs.Contains(st("AM")) _
            Order By st("LastName"), st("FirstName") _
            Select AM = st("AM"), LastName = st("LastName"), FirstName = st("FirstName"), TmSynd = st("Class"), Room = tt("Room"), TeacherName = tt("TeacherName"), Subject = tt("Subject"), Period = tt("Period")).ToList

        ' x1 reaches timetable rows through StudentChoices_: student to choices by StudentID, then
        ' each choice matched to TmSynd, which covers co-taught groups outside the class.
        Dim x1 = (From tt In TimeTable_ Join ch In StudentChoices_ Join st In Students_ On ch("StudentID") Equals st("StudentID") _
                              On tt("TmSynd") Equals ch("Choice") _
                              Order By st("LastName"), st("FirstName") _
                              Where tt("Day") = DayName And tt("Period") = cmbPeriod.Text And AMs.Contains(st("AM")) _
                              Select AM = st("AM"), LastName = st("LastName"), FirstName = st("FirstName"), TmSynd = ch("Choice"), Room = tt("Room"), TeacherName = tt("TeacherName"), Subject = tt("Subject"), Period = tt("Period")).ToList

        ' longAMs covers every student whose AM is longer than AM_Length, not only the requested
        ' ones. x2 pairs them with their class's rows and keeps only the last AM_Length characters
        ' of the AM; for example, with AM_Length 4, AM 12345 becomes 2345.
        Dim longAMs = (From st In Students_ Where st("AM").ToString.Length > AM_Length Select st("AM")).ToList
        Dim x2 = (From tt In TimeTable_ Join st In Students_ _
                  On tt("TmSynd") Equals st("Class") _
                  Where tt("Day") = DayName And tt("Period") = cmbPeriod.Text _
                  And longAMs.Contains(st("AM")) _
            Order By st("LastName"), st("FirstName") _
            Select AM = Strings.Right(CStr(st("AM")), AM_Length), LastName = st("LastName"), FirstName = st("FirstName"), TmSynd = st("Class"), Room = tt("Room"), TeacherName = tt("TeacherName"), Subject = tt("Subject"), Period = tt("Period")).ToList

        ' Student modes rebuild all three lists without the period filter so a student's whole day
        ' is listed; the period-filtered results above are discarded.
        If Me.rbStudent.Checked Or Me.rbamstnm.Checked Then
            x0 = (From tt In TimeTable_ Join st In Students_ _
                  On tt("TmSynd") Equals st("Class") _
                  Where tt("Day") = DayName And AMs.Contains(st("AM")) _
                  Order By st("LastName"), st("FirstName") _
                  Select AM = st("AM"), LastName = st("LastName"), FirstName = st("FirstName"), TmSynd = st("Class"), Room = tt("Room"), TeacherName = tt("TeacherName"), Subject = tt("Subject"), Period = tt("Period")).ToList
            x1 = (From tt In TimeTable_ Join ch In StudentChoices_ Join st In Students_ On ch("StudentID") Equals st("StudentID") _
                  On tt("TmSynd") Equals ch("Choice") _
                  Order By st("LastName"), st("FirstName") _
                  Where tt("Day") = DayName And AMs.Contains(st("AM")) _
                  Select AM = st("AM"), LastName = st("LastName"), FirstName = st("FirstName"), TmSynd = ch("Choice"), Room = tt("Room"), TeacherName = tt("TeacherName"), Subject = tt("Subject"), Period = tt("Period")).ToList
            x2 = (From tt In TimeTable_ Join st In Students_ _
                  On tt("TmSynd") Equals st("Class") _
                  Where tt("Day") = DayName And longAMs.Contains(st("AM")) _
                  Order By st("LastName"), st("FirstName") _
                  Select AM = Strings.Right(CStr(st("AM")), AM_Length), LastName = st("LastName"), FirstName = st("FirstName"), TmSynd = st("Class"), Room = tt("Room"), TeacherName = tt("TeacherName"), Subject = tt("Subject"), Period = tt("Period")).ToList
        End If

        ' x is a flat all-string table holding the merged x0 and x1 rows, which both output
        ' layouts below read from.
        Dim x As New DataTable
        x.Columns.Add("Period", Type.GetType("System.String"))
        x.Columns.Add("AM", Type.GetType("System.String"))
        x.Columns.Add("LastName", Type.GetType("System.String"))
        x.Columns.Add("FirstName", Type.GetType("System.String"))
        x.Columns.Add("TmSynd", Type.GetType("System.String"))
        x.Columns.Add("Subject", Type.GetType("System.String"))
        x.Columns.Add("Room", Type.GetType("System.String"))
        x.Columns.Add("TeacherName", Type.GetType("System.String"))
        For Each Student In x0.Union(x1)
            Dim row As DataRow
            row = x.NewRow

            row("Period") = Student.Period
            row("AM") = Student.AM
            row("LastName") = Student.LastName
            row("FirstName") = Student.FirstName
            row("TmSynd") = Student.TmSynd
            row("Subject") = Student.Subject
            row("Room") = Student.Room
            row("TeacherName") = Student.TeacherName
            ' A row whose AM equals a truncated long AM takes TmSynd, Subject, Room and
            ' TeacherName from the first such x2 entry. In class mode x2 is already limited to one
            ' period. Student modes also require the period to match, since x2 then spans the
            ' whole day.
            Dim qs = From q_s In x2 Where q_s.AM = Student.AM
            If Me.rbStudent.Checked Or Me.rbamstnm.Checked Then
                qs = From q_s In x2 Where q_s.AM = Student.AM _
                    And q_s.Period = Student.Period
            End If
            If qs.Count > 0 Then
                row("TmSynd") = qs.FirstOrDefault.TmSynd
                row("Subject") = qs.FirstOrDefault.Subject
                row("Room") = qs.FirstOrDefault.Room
                row("TeacherName") = qs.FirstOrDefault.TeacherName
            End If
            x.Rows.Add(row)
        Next
        ' If all rows share one room, teacher and subject, the class is in a single lesson, and
        ' one summary row is shown. Otherwise one row per student is shown.
        If Me.rbClass.Checked Then
            Dim q = From sqlr In x Select Room = sqlr("Room"), TeacherName = sqlr("TeacherName"), Subject = sqlr("Subject") Distinct
            Dim T As DataTable
            If q.Count = 1 Then
                T = New DataTable
                T.Columns.Add("Αίθουσα", Type.GetType("System.String"))
                T.Columns.Add("Καθηγητής/τρια", Type.GetType("System.String"))
                T.Columns.Add("Μάθημα", Type.GetType("System.String"))
                For Each ch In q
                    Dim dr As DataRow

                    dr = T.NewRow
                    dr("Αίθουσα") = ch.Room
                    dr("Καθηγητής/τρια") = ch.TeacherName
                    dr("Μάθημα") = ch.Subject

                    T.Rows.Add(dr)
                Next
            Else

                Dim q1 = From sqlr In x Select AM = sqlr("AM"), LastName = sqlr("LastName"), FirstName = sqlr("FirstName"), TmSynd = sqlr("TmSynd"), Room = sqlr("Room"), TeacherName = sqlr("TeacherName"), Subject = sqlr("Subject") Distinct
                T = New DataTable
                T.Columns.Add("AM", Type.GetType("System.String"))
                T.Columns.Add("Επίθετο", Type.GetType("System.String"))
                T.Columns.Add("Όνομα", Type.GetType("System.String"))
                T.Columns.Add("Τμήμα/Συνδιδασκαλία", Type.GetType("System.String"))
                T.Columns.Add("Μάθημα", Type.GetType("System.String"))
                T.Columns.Add("Αιθουσα", Type.GetType("System.String"))
                T.Columns.Add("Καθηγητης/τρια", Type.GetType("System.String"))
                For Each ch In q1
                    Dim dr As DataRow
                    dr = T.NewRow
                    dr("AM") = ch.AM
                    dr("Επίθετο") = ch.LastName
                    dr("Όνομα") = ch.FirstName
                    dr("Τμήμα/Συνδιδασκαλία") = ch.TmSynd
                    dr("Μάθημα") = ch.Subject
                    dr("Αιθουσα") = ch.Room
                    dr("Καθηγητης/τρια") = ch.TeacherName

                    T.Rows.Add(dr)
                Next
            End If

            ' An empty table is not bound, so the grid stays cleared but is still made visible;
            ' for example, an empty AM list gives q.Count 0, takes the per-student branch and
            ' yields zero rows.
            If T.Rows.Count <> 0 Then
                Me.DataGridView1.DataSource = T
                Me.DataGridView1.AutoResizeColumns()
            End If
            Me.DataGridView1.Visible = True
        End If
        ' Both student modes show one row per period, including the period column that class mode
        ' omits.
        If Me.rbStudent.Checked Or Me.rbamstnm.Checked Then
            Dim T As New DataTable
            T.Columns.Add("Περίοδος", Type.GetType("System.String"))
            T.Columns.Add("AM", Type.GetType("System.String"))
            T.Columns.Add("Επίθετο", Type.GetType("System.String"))
            T.Columns.Add("Όνομα", Type.GetType("System.String"))
            T.Columns.Add("Τμήμα/Συνδιδασκαλία", Type.GetType("System.String"))
            T.Columns.Add("Μάθημα", Type.GetType("System.String"))
            T.Columns.Add("Αίθουσα", Type.GetType("System.String"))
            T.Columns.Add("Καθηγητής", Type.GetType("System.String"))
            Dim q1 = From sqlr In x Select _
                    Period = sqlr("Period"), AM = sqlr("AM"), LastName = sqlr("LastName"), FirstName = sqlr("FirstName"), TmSynd = sqlr("TmSynd"), Room = sqlr("Room"), TeacherName = sqlr("TeacherName"), Subject = sqlr("Subject") _
                    Distinct
            For Each Student In q1
                Dim dr As DataRow
                dr = T.NewRow

                dr("Περίοδος") = Student.Period

                dr("AM") = Student.AM

                dr("Επίθετο") = Student.LastName

                dr("Όνομα") = Student.FirstName

                dr("Τμήμα/Συνδιδασκαλία") = Student.TmSynd

                dr("Μάθημα") = Student.Subject

                dr("Αίθουσα") = Student.Room

                dr("Καθηγητής") = Student.TeacherName

                T.Rows.Add(dr)
            Next
            ' Sorting through DefaultView orders what the grid shows by the period column without
            ' reordering the rows themselves.
            T.DefaultView.Sort = "Περίοδος ASC"
            Me.DataGridView1.DataSource = T
            Me.DataGridView1.AutoResizeColumns()
            Me.DataGridView1.Visible = True
        End If
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Fills cmbStudent with the chosen class's students by last then first name. Its handler is
    ''' detached so that resetting the index to -1 does not raise the message about filling in class
    ''' and student.
    ''' </summary>
    Private Sub CmbClassB_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbClassB.SelectedIndexChanged
        RemoveHandler cmbStudent.SelectedIndexChanged, AddressOf CmbStudent_SelectedIndexChanged
        Dim q = From Students In Students_ _
            Order By Students("Class"), Students("LastName"), Students("FirstName") _
                  Where Students("Class") = cmbClassB.Text _
                    Select AM = Students("AM"), LastName = Students("LastName"), FirstName = Students("FirstName")
        Dim dtStudents As DataTable
        dtStudents = New DataTable
        dtStudents.Columns.Add("AM", Type.GetType("System.String"))
        dtStudents.Columns.Add("FullName", Type.GetType("System.String"))
        For Each st In q
            Dim drStudents As DataRow
            drStudents = dtStudents.NewRow
            drStudents("AM") = st.AM
            drStudents("FullName") = st.LastName & " " & st.FirstName
            dtStudents.Rows.Add(drStudents)
        Next
        With Me.cmbStudent
            .DataSource = dtStudents
            .DisplayMember = "FullName"
            .ValueMember = "AM"
            .SelectedIndex = -1
        End With
        cmbStudent.Enabled = True
        AddHandler cmbStudent.SelectedIndexChanged, AddressOf CmbStudent_SelectedIndexChanged
    End Sub
    ''' <summary>
    ''' Checking a mode attaches its refresher to period and date changes and runs it once;
    ''' unchecking hides the grid and detaches them, and RemoveHandler of a delegate that is not
    ''' attached does nothing.
    ''' </summary>
    Private Sub RbClass_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbClass.CheckedChanged
        If Me.rbClass.Checked = False Then
            Me.DataGridView1.Visible = False
            RemoveHandler cmbPeriod.SelectedIndexChanged, AddressOf CmbClass_SelectedIndexChanged
            RemoveHandler DateTimePicker1.ValueChanged, AddressOf CmbClass_SelectedIndexChanged
        Else
            AddHandler cmbPeriod.SelectedIndexChanged, AddressOf CmbClass_SelectedIndexChanged
            AddHandler DateTimePicker1.ValueChanged, AddressOf CmbClass_SelectedIndexChanged
            CmbClass_SelectedIndexChanged(Me.cmbClass, Nothing)
        End If
    End Sub
    Private Sub RbStudent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbStudent.CheckedChanged
        If Me.rbStudent.Checked = False Then
            Me.DataGridView1.Visible = False
            RemoveHandler cmbPeriod.SelectedIndexChanged, AddressOf CmbStudent_SelectedIndexChanged
            RemoveHandler DateTimePicker1.ValueChanged, AddressOf CmbStudent_SelectedIndexChanged
        Else
            AddHandler cmbPeriod.SelectedIndexChanged, AddressOf CmbStudent_SelectedIndexChanged
            AddHandler DateTimePicker1.ValueChanged, AddressOf CmbStudent_SelectedIndexChanged
            CmbStudent_SelectedIndexChanged(Me.cmbStudent, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Focusing either the AM text box or the name picker selects AM/name mode.
    ''' </summary>
    Private Sub TxtAM_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAM.GotFocus, cmbStudentname.GotFocus
        Me.rbamstnm.Checked = True
    End Sub

    ''' <summary>
    ''' The text can come from typing, from cmbStudentname or from a grid double-click.
    ''' cmbStudentname's handler is detached because setting its SelectedValue would write the AM
    ''' back into txtAM and re-enter this handler. Numeric text is treated as an exact AM. Other
    ''' text matches students whose last or first name contains it, so several students can appear.
    ''' Empty text loads nothing and leaves the grid as it was.
    ''' </summary>
    Private Sub TxtAM_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAM.TextChanged
        RemoveHandler cmbStudentname.SelectedIndexChanged, AddressOf CmbStudentname_SelectedIndexChanged
        If Me.txtAM.Text <> "" And IsNumeric(txtAM.Text) Then
            Me.cmbStudentname.SelectedValue = Me.txtAM.Text
            Dim q = (From st In Students_ Where st("AM") = txtAM.Text Select st("AM")).ToList
            LoadDgv(q)
        End If
        If Me.txtAM.Text <> "" And Not IsNumeric(txtAM.Text) Then
            Me.cmbStudentname.SelectedValue = Me.txtAM.Text
            Dim q = (From st In Students_ Where st("LastName").Contains(txtAM.Text) Or st("FirstName").Contains(txtAM.Text) Select st("AM")).ToList
            LoadDgv(q)
        End If
        AddHandler Me.cmbStudentname.SelectedIndexChanged, AddressOf CmbStudentname_SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' In this mode the text handler itself is what gets hooked to period and date changes,
    ''' rerunning the current AM or name search.
    ''' </summary>
    Private Sub Rbamstnm_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbamstnm.CheckedChanged
        If Me.rbamstnm.Checked = False Then
            Me.DataGridView1.Visible = False
            RemoveHandler cmbPeriod.SelectedIndexChanged, AddressOf TxtAM_TextChanged
            RemoveHandler DateTimePicker1.ValueChanged, AddressOf TxtAM_TextChanged
        Else
            AddHandler cmbPeriod.SelectedIndexChanged, AddressOf TxtAM_TextChanged
            AddHandler DateTimePicker1.ValueChanged, AddressOf TxtAM_TextChanged
            TxtAM_TextChanged(Me.txtAM, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Only copies the AM into txtAM; the loading happens in txtAM's TextChanged handler.
    ''' </summary>
    Private Sub CmbStudentname_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbStudentname.SelectedIndexChanged
        Me.txtAM.Text = Me.cmbStudentname.SelectedValue.ToString
    End Sub

    ''' <summary>
    ''' Printing works only while the grid is visible; it hands the grid to the shared dgv2Print and
    ''' calls dgvPrint in landscape.
    ''' </summary>
    Private Sub CmdPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        If DataGridView1.Visible = True Then
            dgv2Print = Me.DataGridView1
            Call dgvPrint("Landscape")
        ElseIf DataGridView1.Visible = True Then
            dgv2Print = Me.DataGridView1
            Call dgvPrint("Landscape")
        Else
            MsgBox("Δεν υπάρχουν δεδομένα για εκτύπωση", , "Προειδοποίηση")
        End If
    End Sub

    ''' <summary>
    ''' Each new binding reapplies AllCells sizing; sender is used late-bound.
    ''' </summary>
    Private Sub DataGridView1_DataSourceChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.DataSourceChanged
        sender.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
    End Sub
    ''' <summary>
    ''' Only in AM/name mode, whose tables always have an AM column, double-clicking a row copies
    ''' that row's AM into txtAM, which reloads the grid for that one student.
    ''' </summary>
    Private Sub DataGridView1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        If rbamstnm.Checked = True Then
            Dim am As String = DataGridView1.CurrentRow.Cells("AM").Value
            txtAM.Text = am
        End If
    End Sub

End Class
