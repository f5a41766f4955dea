' Fills the absence form for the date in DateTimePicker1 and the logged-in teacher, reading only
' from the in-memory tables Absence_, Students_, TimeTable_ and TaughtMaterial_. Controls are
' found by names built from a period number: DataGridViewN and TextBoxN hold each period's
' absences and taught material, and TextBoxNN with LinkLabelNN show earlier material for that
' period. LoadAll reads NoOfPer straight after calling DecideOrario, so the period count has to be
' settled by that call before any grid is filled. The TextChanged handler calls GetYlh to build
' the earlier-material text. Txt_KeyPress stops the apostrophe from being typed into the material
' boxes.
Imports System.Net.Mail
Imports System.Data.OleDb
Imports System.Net.NetworkInformation
Imports System.Math
Imports System.Management


Partial Public Class FrmAbsence
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes the period number from the last character of the sender's name, so it works for
    ''' indices 1 to 9. For example, a sender named LinkLabel33 gives 3, which selects TextBox33 and
    ''' LinkLabel33. When the link text contains the word Εμφάνιση the box is emptied; otherwise it
    ''' is filled by GetYlh.
    ''' </summary>
    Private Sub ShowPrevTaughtMaterial_TextChanged(sender As Object, e As EventArgs)
        Me.Cursor = Cursors.WaitCursor
        Dim tmpIndx As Integer = Strings.Right(sender.name, 1)
        Try
            If Me.Controls("LinkLabel" & tmpIndx & tmpIndx).Text.Contains("Εμφάνιση") Then
                Me.Controls("TextBox" & tmpIndx & tmpIndx).Text = ""
            Else
                Me.Controls("TextBox" & tmpIndx & tmpIndx).Text = GetYlh(tmpIndx)
                ' Moves the caret past the last character and scrolls there. Because GetYlh lists
                ' entries newest first, this leaves the oldest entry in the window in view.
                CType(Me.Controls("TextBox" & tmpIndx & tmpIndx), TextBox).SelectionStart = CType(Me.Controls("TextBox" & tmpIndx & tmpIndx), TextBox).Text.Length
                CType(Me.Controls("TextBox" & tmpIndx & tmpIndx), TextBox).ScrollToCaret()
            End If
        Catch ex As Exception
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Has no As clause, so it returns Object; every path returns a String. It first finds the
    ''' class (TmSynd) and subject taught in period indx on the picked date. It then gathers the
    ''' teacher's earlier material for that class and subject from the month before, and formats it
    ''' as text. If the class and subject can't be found, it returns a message instead.
    ''' </summary>
    Private Function GetYlh(ByVal indx As Integer)
        Me.Cursor = Cursors.WaitCursor
        Dim SelectedDte As String = DateTimePicker1.Value.ToString("yyyy/MM/dd")

        Dim NoOfPer As String = indx
        Dim DayPr As String = GetDayNameByDate(SelectedDte)
        Dim TmSynd As String = ""
        Dim Subject As String = ""

        ' Apostrophes in the teacher's name are doubled so the DataTable.Select filter stays
        ' valid. AbDate is compared as a quoted yyyy/MM/dd string.
        Dim Selection As String = "Teacher = '" & Replace(TeacherName, "'", "''") & "' And AbDate = '" & SelectedDte & "' And Period = " & NoOfPer & ""
        Dim row() As DataRow
        row = Absence_.Select(Selection)
        ' An absence record the teacher already saved for this date and period takes precedence.
        ' When there is none, the timetable is searched by weekday name and period only, and the
        ' first match is used.
        If row.Length > 0 Then
            TmSynd = row(0)("TmSynd")
            Subject = row(0)("Subject")
        Else
            Dim periodLessons = From TimeTable In TimeTable_ Where TimeTable("Day") = DayPr And TimeTable("Period") = NoOfPer Select New With {.TmSynd = TimeTable("TmSynd"), .Subject = TimeTable("Subject")}
            If periodLessons.Count > 0 Then
                TmSynd = periodLessons(0).TmSynd
                Subject = periodLessons(0).Subject
            Else
                Return "Δεν υπάρχουν αρκετά δεδομένα για να εμφανιστεί η προηγούμενη ύλη"
            End If
        End If

        ' Keeps only rows dated before the picked date that match this teacher, class and subject.
        ' They are ordered newest date first, then by period ascending within a date.
        Dim earlierMaterial = From TaughtMaterial In TaughtMaterial_ Where TaughtMaterial("Dte") < SelectedDte And TaughtMaterial("Teacher") = TeacherName And TaughtMaterial("TmSynd") = TmSynd And TaughtMaterial("Subject") = Subject Order By TaughtMaterial("Dte") Descending, TaughtMaterial("Period") Select Ημερομηνία = TaughtMaterial("Dte"), Περίοδος = TaughtMaterial("Period"), Ύλη = TaughtMaterial("Content")

        Dim dtForExcel As New DataTable
        dtForExcel.Columns.Add("Ημερομηνία", Type.GetType("System.DateTime"))
        dtForExcel.Columns.Add("Μέρα", Type.GetType("System.String"))
        dtForExcel.Columns.Add("Περίοδος", Type.GetType("System.String"))
        dtForExcel.Columns.Add("Ύλη", Type.GetType("System.String"))

        Dim drExcel As DataRow
        For Each material In earlierMaterial
            drExcel = dtForExcel.NewRow
            Dim datum As Date = material.Ημερομηνία
            drExcel("Ημερομηνία") = datum
            drExcel("Μέρα") = datum.ToString("dddd")
            drExcel("Περίοδος") = material.Περίοδος
            drExcel("Ύλη") = material.Ύλη
            dtForExcel.Rows.Add(drExcel)
        Next
        ' Narrows the list to one month. If the picker shows the 15th, rows from the 15th of the
        ' previous month up to, but not including, the 15th remain. The period column is a String,
        ' so the descending sort compares periods as text, which matches numeric order for single
        ' digits.
        If dtForExcel.Rows.Count > 0 Then

            Dim DateFr As DateTime = DateTimePicker1.Value
            Dim DateTiL As DateTime = DateTimePicker1.Value
            Dim monthFilter As String = "Ημερομηνία >= '" & DateFr.AddMonths(-1).ToString("yyyy/MM/dd") & "' And Ημερομηνία < '" & DateTiL.ToString("yyyy/MM/dd") & "'"
            Dim row_() As DataRow
            row_ = dtForExcel.Select(monthFilter)
            If row_.Length > 0 Then
                dtForExcel = row_.CopyToDataTable
                dtForExcel.DefaultView.Sort = "Ημερομηνία DESC, Περίοδος DESC"
                dtForExcel = dtForExcel.DefaultView.ToTable
            Else
                ' When nothing falls inside the window, an empty table with the same columns takes
                ' its place. The row count below then leads to the "no material" message.
                dtForExcel = New DataTable
                dtForExcel.Columns.Add("Ημερομηνία", Type.GetType("System.DateTime"))
                dtForExcel.Columns.Add("Μέρα", Type.GetType("System.String"))
                dtForExcel.Columns.Add("Περίοδος", Type.GetType("System.String"))
                dtForExcel.Columns.Add("Ύλη", Type.GetType("System.String"))
            End If
        End If
        If dtForExcel.Rows.Count > 0 Then
            Dim pt As String = ""
            ' Each entry becomes a line with weekday, date and period, then a content line, then a
            ' blank line.
            For Each dr As DataRow In dtForExcel.Rows
                pt += dr("Μέρα") & ", "
                pt += dr("Ημερομηνία") & ", " & dr("Περίοδος") & "η Περ." & vbCrLf
                pt += dr("Ύλη") & vbCrLf
                pt += vbCrLf
            Next
            ' Drops only the final character, which is the line feed of the last blank line.
            pt = Strings.Left(pt, pt.Length - 1)
            Return pt
        Else
            Return "Δεν έχετε καταχωρήσει ύλη"
        End If
    End Function

    ''' <summary>
    ''' Rebuilds every period's grid and material box for the picked date. The eighth-period
    ''' controls are shown only when NoOfPer equals 8.
    ''' </summary>
    Private Sub LoadAll()
        DecideOrario()
        Label8.Visible = NoOfPer = 8
        DataGridView8.Visible = NoOfPer = 8
        TextBox8.Visible = NoOfPer = 8
        TextBox88.Visible = NoOfPer = 8
        LinkLabel88.Visible = NoOfPer = 8
        SetControlsPositionAndSize(Me.Controls("Datagridview1"), Nothing)
        'go through the available datagridviews and don't let the user sort by clicking the header.
        For i As Integer = 1 To NoOfPer
            Dim dgv As DataGridView = Me.Controls("DataGridView" & i)
            For x As Integer = 0 To dgv.Columns.Count - 1
                dgv.Columns(x).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
        Next

        ColourDataGridView()
        Me.Cursor = Cursors.WaitCursor

        Dim SelectedDte As String = DateTimePicker1.Value.ToString("yyyy/MM/dd")
        ' ToArray takes a snapshot of the absence rows, so only the picked day's records of the
        ' logged-in teacher are copied into the typed table below.
        Dim AbsRec = (From Absence In Absence_.AsEnumerable.ToArray Where Absence("AbDate") = SelectedDte And Absence("Teacher") = TeacherName Select AbsenceID = Absence("AbsenceID"), StudentID = Absence("StudentID"), AbDate = Absence("AbDate"), TmSynd = Absence("TmSynd"), Subject = Absence("Subject"), Period = Absence("Period"), Teacher = Absence("Teacher"), Delay = Absence("Delay"), ExcusePermit = Absence("ExcusePermit"), Uniform = Absence("Uniform"), Disturb = Absence("Disturb"), GoneToActivity = Absence("GoneToActivity")).ToList

        ' Copies the day's records into a table with typed columns, so Period is an Int32. This
        ' lets the per-period query below compare it with the loop counter.
        Dim dayAbsences As New DataTable
        dayAbsences.Columns.Add("AbsenceID", Type.GetType("System.Int32"))
        dayAbsences.Columns.Add("StudentID", Type.GetType("System.Int32"))
        dayAbsences.Columns.Add("AbDate", Type.GetType("System.DateTime"))
        dayAbsences.Columns.Add("TmSynd", Type.GetType("System.String"))
        dayAbsences.Columns.Add("Subject", Type.GetType("System.String"))
        dayAbsences.Columns.Add("Period", Type.GetType("System.Int32"))
        dayAbsences.Columns.Add("Teacher", Type.GetType("System.String"))
        dayAbsences.Columns.Add("Delay", Type.GetType("System.Int32"))
        dayAbsences.Columns.Add("ExcusePermit", Type.GetType("System.Boolean"))
        dayAbsences.Columns.Add("Uniform", Type.GetType("System.Boolean"))
        dayAbsences.Columns.Add("Disturb", Type.GetType("System.Boolean"))
        dayAbsences.Columns.Add("GoneToActivity", Type.GetType("System.Boolean"))


        Dim NewRow As DataRow

        For n As Integer = 0 To AbsRec.Count - 1

            NewRow = dayAbsences.NewRow
            NewRow("AbsenceID") = AbsRec(n).AbsenceID
            NewRow("StudentID") = AbsRec(n).StudentID
            NewRow("AbDate") = AbsRec(n).AbDate
            NewRow("TmSynd") = AbsRec(n).TmSynd
            NewRow("Subject") = AbsRec(n).Subject
            NewRow("Period") = AbsRec(n).Period
            NewRow("Teacher") = AbsRec(n).Teacher
            NewRow("Delay") = AbsRec(n).Delay
            NewRow("ExcusePermit") = AbsRec(n).ExcusePermit
            NewRow("Uniform") = AbsRec(n).Uniform
            NewRow("Disturb") = AbsRec(n).Disturb
            NewRow("GoneToActivity") = AbsRec(n).GoneToActivity

            dayAbsences.Rows.Add(NewRow)
        Next

        ' For each period, the day's absences are joined to students by StudentID and sorted by
        ' last name, first name, then AM. The result is copied into a display table with Greek
        ' headers and bound to DataGridViewN.
        For i As Integer = 1 To NoOfPer

            Dim datatable_ As New DataTable

            Dim dtgrVw As DataGridView = Me.Controls("DataGridView" & i)
            Dim Indx As Integer = i

            ' This is an inner join, so an absence whose StudentID has no row in Students_ is not
            ' shown. Indx is a local copy of the loop counter, used inside the query.
            Dim periodRecords = From absenceRec In dayAbsences.AsEnumerable
                        Join Stud In Students_.AsEnumerable
                        On absenceRec("StudentID") Equals Stud("StudentID")
                        Where absenceRec("Period") = Indx
                        Order By Stud("LastName"), Stud("FirstName"), Stud("AM")
                        Select Absence = absenceRec("Subject"), Synd = absenceRec("TmSynd"),
                            AbsenceID = absenceRec("AbsenceID"), StudentID = Stud("StudentID"),
                            AM = Stud("AM"), FirstName = Stud("FirstName"), LastName = Stud("LastName"), Τμήμα = Stud("Class"), Delay = absenceRec("Delay"), Period = absenceRec("Period"), Epeval = "Διαγραφή", ExcusePermit = absenceRec("ExcusePermit"), Uniform = absenceRec("Uniform"), Disturb = absenceRec("Disturb"), GoneToActivity = absenceRec("GoneToActivity")


            datatable_.Columns.Add("AbsenceID", Type.GetType("System.Int32"))
            datatable_.Columns.Add("StudentID", Type.GetType("System.Int32"))
            datatable_.Columns.Add("Period", Type.GetType("System.Int32"))
            datatable_.Columns.Add("AM", Type.GetType("System.String"))
            datatable_.Columns.Add("Όνομα", Type.GetType("System.String"))
            datatable_.Columns.Add("Επίθετο", Type.GetType("System.String"))
            datatable_.Columns.Add("Τμήμα", Type.GetType("System.String"))
            datatable_.Columns.Add("Καθυστέρηση", Type.GetType("System.String"))
            datatable_.Columns.Add("Άδ. Εξ.", Type.GetType("System.Boolean"))
            datatable_.Columns.Add("Στολή", Type.GetType("System.Boolean"))
            datatable_.Columns.Add("Ενόχληση", Type.GetType("System.Boolean"))
            datatable_.Columns.Add("Δραστ.", Type.GetType("System.Boolean"))
            datatable_.Columns.Add("Επεξεργασία", Type.GetType("System.String"))
            datatable_.Columns.Add("TmSynd", Type.GetType("System.String"))
            datatable_.Columns.Add("Subject", Type.GetType("System.String"))


            Dim absenceRow As DataRow

            For Each record In periodRecords.ToList()

                absenceRow = datatable_.NewRow
                absenceRow("AbsenceID") = record.AbsenceID
                absenceRow("StudentID") = record.StudentID
                absenceRow("Period") = record.Period
                absenceRow("AM") = record.AM
                absenceRow("Όνομα") = record.FirstName
                absenceRow("Επίθετο") = record.LastName
                absenceRow("Τμήμα") = record.Τμήμα
                ' Delay is stored in a String column here, so a zero delay becomes the text "0".
                ' The loop after binding compares it with 0 and replaces it with DBNull so the
                ' cell shows blank.
                absenceRow("Καθυστέρηση") = record.Delay
                absenceRow("Άδ. Εξ.") = record.ExcusePermit
                absenceRow("Στολή") = record.Uniform
                absenceRow("Ενόχληση") = record.Disturb
                absenceRow("Δραστ.") = record.GoneToActivity
                absenceRow("Επεξεργασία") = "Διαγραφή"
                absenceRow("TmSynd") = record.Synd
                absenceRow("Subject") = record.Absence
                datatable_.Rows.Add(absenceRow)

            Next




            ' Binding must come before the column lookups by name. The four flag columns follow
            ' the ShowExcusePermit, ShowUniform, ShowDisturb and ShowGoneToActivity settings,
            ' while the key and class/subject columns stay hidden.
            Try
                dtgrVw.DataSource = datatable_

                dtgrVw.Columns("AbsenceID").Visible = False
                dtgrVw.Columns("StudentID").Visible = False
                dtgrVw.Columns("Period").Visible = False
                dtgrVw.Columns("TmSynd").Visible = False
                dtgrVw.Columns("Subject").Visible = False
                dtgrVw.Columns("Άδ. Εξ.").Visible = ShowExcusePermit
                dtgrVw.Columns("Στολή").Visible = ShowUniform
                dtgrVw.Columns("Ενόχληση").Visible = ShowDisturb
                dtgrVw.Columns("Δραστ.").Visible = ShowGoneToActivity
                For Each gridRow As DataGridViewRow In dtgrVw.Rows
                    If gridRow.Cells("Καθυστέρηση").Value = 0 Then
                        gridRow.Cells("Καθυστέρηση").Value = DBNull.Value
                    End If
                Next
            Catch ex As Exception
            End Try

            Dim tbx As TextBox = Me.Controls("TextBox" & i)

            ' This filter uses the #date# literal form for Dte, unlike the quoted string used on
            ' Absence_. Only the first matching row's Content goes into TextBoxN, and with no
            ' match the box is cleared.
            Dim Selection As String = "Dte = #" & SelectedDte & "# And Teacher = '" & Replace(TeacherName, "'", "''") & "' And Period =" & i
            Dim row() As DataRow
            row = TaughtMaterial_.Select(Selection)
            If row.Length > 0 Then
                tbx.Text = row(0)("Content")
            Else
                tbx.Text = ""
            End If

        Next
        Me.Cursor = Cursors.Default
        ' Runs after every grid is bound, because the columns only exist once DataSource is set.
        ' Only the delay and the four flag columns stay editable.
        For i As Integer = 1 To NoOfPer
            Dim D_g As DataGridView = Me.Controls("Datagridview" & i)

            For Each D_gCol As DataGridViewColumn In D_g.Columns
                If D_gCol.Name <> "Καθυστέρηση" And D_gCol.Name <> "Άδ. Εξ." And D_gCol.Name <> "Στολή" And D_gCol.Name <> "Ενόχληση" And D_gCol.Name <> "Δραστ." Then
                    D_gCol.ReadOnly = True
                Else
                    D_gCol.ReadOnly = False
                End If
            Next
        Next

    End Sub


    ''' <summary>
    ''' Handles KeyPress for TextBox1 to TextBox8. Backspace passes straight through; an apostrophe
    ''' triggers a warning, and setting Handled keeps it from being inserted.
    ''' </summary>
    Private Sub Txt_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress, TextBox3.KeyPress, TextBox4.KeyPress, TextBox5.KeyPress, TextBox6.KeyPress, TextBox7.KeyPress, TextBox8.KeyPress
        If Not Asc(e.KeyChar) = Keys.Back Then
            Dim NotAllowedCharacters As String = "'"
            If NotAllowedCharacters.Contains(e.KeyChar.ToString.ToLower) Then
                MsgBox("Ο χαρακτήρας " & e.KeyChar & " δεν επιτρέπεται να χρησιμοποιηθεί", MsgBoxStyle.Critical, "Μή επιτρεπτός χαρακτήρας")
                e.KeyChar = Nothing
                e.Handled = True
            End If
        End If
    End Sub

End Class
