' A Windows form lets the user pick a student class or a teacher, plus a date, for printing an
' absence sheet. ClassTeacher chooses the mode before the form loads: 1 fills cbClass with
' distinct student classes, and any other value rearranges the form for teachers and fills it with
' teacher names. In teacher mode, the cbPrintAll, cbOnly7Period and DateTimePicker1 handlers
' rebuild the teacher list from Teachers_ and TimeTable_ as the options change. Each list is
' copied into a one-column DataTable bound to cbClass. Handlers are detached while values are set
' in code, so one change does not set off another rebuild.
Partial Public Class frmPrintClassAbsenceSheet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rewrites a substitution entry so it shows the absent teacher's subject for that day and
    ''' period. Any other entry comes back unchanged.
    ''' </summary>
    Private Function GetSubject(per As Integer, CurrSubject As String, stDay As String)
        Dim Subj As String = CurrSubject
        Dim Command As String
        Dim CurrTeacher As String
        Dim TeacherAbsences As DataTable
        If CurrSubject.Contains("Αναπλήρωση") Then
            ' Skips the word and the one character after it. For example, "Αναπλήρωση(Name)" gives
            ' "Name)" here, because the name starts at position 12.
            CurrTeacher = Mid(CurrSubject, Len("Αναπλήρωση") + 2) ' Get teacher's name
            If CurrTeacher <> "" Then
                ' Drops the final character, so "Name)" becomes "Name". A one-character remainder
                ' becomes "".
                CurrTeacher = Strings.Left(CurrTeacher, CurrTeacher.Length - 1)
                ' Single quotes are doubled so that names and days containing apostrophes stay
                ' valid inside the SQL literals.
                Command = "SELECT [Subject] FROM [TimeTable] WHERE TeacherName='" & Replace(CurrTeacher, "'", "''") & "' AND Day='" & Replace(stDay, "'", "''") & "' AND Period=" & per
                TeacherAbsences = RunSqlAccessR(Command, -10, 0)
                ' Only the first matching timetable row is used. With no match, Subj keeps the
                ' original entry.
                If TeacherAbsences.Rows.Count > 0 Then Subj = "Αναπλήρωση (" & TeacherAbsences.Rows(0).Item("Subject") & ")"
            End If
        End If
        Return Subj
    End Function

    ''' <summary>
    ''' 1 selects the student-class version in Load. The teacher-list rebuild in
    ''' cbPrintAll_CheckedChanged runs only for 2.
    ''' </summary>
    Private _ClassTeacher As Integer
    Public Property ClassTeacher() As Integer
        Get
            Return _ClassTeacher
        End Get
        Set(ByVal value As Integer)
            _ClassTeacher = value
        End Set
    End Property

    Private Sub frmPrintClassAbsenceSheet_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Dim ClassTable As DataTable
        Dim CurrClass As Object
        Dim Class_Row As DataRow

        ' Only the date parts are compared, as yyyy/MM/dd strings. The handler is detached while
        ' the server date is set, so DateTimePicker1_ValueChanged does not uncheck cbPrintAll
        ' during loading.
        If DateTimePicker1.Value.ToString("yyyy/MM/dd") <> GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") Then
            RemoveHandler DateTimePicker1.ValueChanged, AddressOf DateTimePicker1_ValueChanged
            DateTimePicker1.Value = GetDateTimeFromSQLServer
            AddHandler DateTimePicker1.ValueChanged, AddressOf DateTimePicker1_ValueChanged
        End If


        If _ClassTeacher = 1 Then ' Fill ComboBox cbClass with entries
            ' Get classes distinct using LINQ
            Dim query = From Students In Students_
                        Join StudentChoices In StudentChoices_
                        On Students("StudentID") Equals StudentChoices("StudentID")
                        Where Students("AM").ToString.Length <= AM_Length
                        Order By Students("Class")
                        Select Students("Class")

            ' Distinct removes repeated classes from the ordered sequence, leaving one entry per
            ' class.
            Dim MaxClasses = query.Distinct()

            ClassTable = New DataTable
            ClassTable.Columns.Add("Class", Type.GetType("System.String"))
            'Fill DataTable for the DataSource for the ComboBox
            For Each CurrClass In MaxClasses
                Class_Row = ClassTable.NewRow
                Class_Row("Class") = CurrClass
                ClassTable.Rows.Add(Class_Row)
            Next
            ' The DataTable serves as the ComboBox data source, with DisplayMember naming its
            ' single column.
            cbClass.DataSource = ClassTable
            cbClass.DisplayMember = "Class"

        Else
            ' Change controls from Student Class Printing Version to Teachers Version
            With lblSelectTitle
                ' Any ClassTeacher value other than 1 reaches this branch and turns the form into
                ' the teacher version.
                .Text = "Επιλέξτε Καθηγητή:"
                .Left = 25
            End With
            Me.Width = 680
            Me.Width = 780
            Me.Text = "Εκτύπωση Απουσιολογίου Καθηγητή"
            With cbPrintAll
                .Left = 500
                .Text = "Όλοι οι Καθηγητές"
                ' cbPrintAll is lined up with cbClass, and cbOnly7Period is placed directly
                ' beneath it.
                .Top = cbClass.Top
            End With
            With cbOnly7Period
                .Visible = True
                .Left = cbPrintAll.Left + 5
                .Top = cbPrintAll.Top + cbPrintAll.Height
                .AutoSize = False
                .Width = 350
            End With
            cbClass.Width = 300

            ' Only teachers with a non-empty PMP are listed, one entry per distinct full name.
            Dim query = From Teachers In Teachers_
                        Where Teachers("PMP") <> ""
                        Order By Teachers("FullName")
                        Select Teachers("FullName")
            Dim MaxClasses = query.Distinct()

            ClassTable = New DataTable
            ClassTable.Columns.Add("Teacher", Type.GetType("System.String"))
            'Fill DataTable for the DataSource for the ComboBox
            For Each CurrClass In MaxClasses
                Class_Row = ClassTable.NewRow
                Class_Row("Teacher") = CurrClass
                ClassTable.Rows.Add(Class_Row)
            Next
            cbClass.DataSource = ClassTable
            cbClass.DisplayMember = "Teacher"
        End If
    End Sub

    Private Sub cbPrintAll_CheckedChanged(sender As Object, e As System.EventArgs) Handles cbPrintAll.CheckedChanged
        ' Printing all entries makes a single selection meaningless, so cbClass is disabled.
        cbClass.Enabled = Not cbPrintAll.Checked
        ' The seventh-period filter applies only while printing all teachers.
        cbOnly7Period.Enabled = cbPrintAll.Checked
        If _ClassTeacher = 2 Then
            ' Rebuilds the full teacher list in either direction, discarding any seventh-period
            ' filtering applied earlier.
            Dim query = From Teachers In Teachers_
                        Where Teachers("PMP") <> ""
                        Order By Teachers("FullName")
                        Select Teachers("FullName")
            Dim MaxClasses = query.Distinct()

            Dim TeacherTable = New DataTable
            TeacherTable.Columns.Add("Teacher", Type.GetType("System.String"))
            'Fill DataTable for the DataSource for the ComboBox
            Dim Class_Row As DataRow
            For Each CurrClass In MaxClasses
                Class_Row = TeacherTable.NewRow
                Class_Row("Teacher") = CurrClass
                TeacherTable.Rows.Add(Class_Row)
            Next
            cbClass.DataSource = TeacherTable
            cbClass.DisplayMember = "Teacher"
            If Not cbPrintAll.Checked Then
                ' The list was just rebuilt in full, so cbOnly7Period is cleared with its handler
                ' detached to avoid building the same list a second time.
                RemoveHandler cbOnly7Period.CheckedChanged, AddressOf cbOnly7Period_CheckedChanged
                cbOnly7Period.Checked = False
                AddHandler cbOnly7Period.CheckedChanged, AddressOf cbOnly7Period_CheckedChanged
            End If
        End If
    End Sub

    Private Sub cbOnly7Period_CheckedChanged(sender As Object, e As System.EventArgs) Handles cbOnly7Period.CheckedChanged
        Dim Class_Row As DataRow
        If cbOnly7Period.Checked Then ' Show teachers only at seventh period in DateTime Day of DateTimePicker1.Value
            ' The weekday name of the chosen date is compared against the Day column of
            ' TimeTable_.
            Dim stDay As String = GetDayNameByDate(DateTimePicker1.Value)

            ' Lists teachers who have a timetable entry in period 7 on that day. Unlike the other
            ' lists, this one does not filter on PMP.
            Dim query = From Teachers In Teachers_
                        Join TimeTable In TimeTable_
                        On Teachers("FullName") Equals TimeTable("TeacherName")
                        Where TimeTable("Day") = stDay AndAlso TimeTable("Period") = 7
                        Order By Teachers("FullName")
                        Select Teachers("FullName")
            Dim MaxClasses = query.Distinct()

            Dim TeacherTable = New DataTable
            TeacherTable.Columns.Add("Teacher", Type.GetType("System.String"))
            'Fill DataTable for the DataSource for the ComboBox
            For Each CurrClass In MaxClasses
                Class_Row = TeacherTable.NewRow
                Class_Row("Teacher") = CurrClass
                TeacherTable.Rows.Add(Class_Row)
            Next
            cbClass.DataSource = TeacherTable
            cbClass.DisplayMember = "Teacher"
        Else 'cbOnly7Period
            ' Unchecking the filter brings back the full list of teachers with a PMP.
            Dim query = From Teachers In Teachers_
                        Where Teachers("PMP") <> ""
                        Order By Teachers("FullName")
                        Select Teachers("FullName")
            Dim MaxClasses = query.Distinct()

            Dim TeacherTable = New DataTable
            TeacherTable.Columns.Add("Teacher", Type.GetType("System.String"))
            'Fill DataTable for the DataSource for the ComboBox
            For Each CurrClass In MaxClasses
                Class_Row = TeacherTable.NewRow
                Class_Row("Teacher") = CurrClass
                TeacherTable.Rows.Add(Class_Row)
            Next
            cbClass.DataSource = TeacherTable
            cbClass.DisplayMember = "Teacher"
        End If
    End Sub


    Private Sub DateTimePicker1_ValueChanged(sender As Object, e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        ' Unchecking cbPrintAll also clears cbOnly7Period, so a seventh-period list built for the
        ' previous date is not kept.
        cbPrintAll.Checked = False
    End Sub


End Class
