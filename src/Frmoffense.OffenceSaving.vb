' Lets a user build a report against one or more students, save it as a draft or submit it, and
' delete it, all through tblOffences and its per-student link table tblOffences_Students.
' LoaddgvStudentsData fills dgvStudents with the chosen students and their approved extra duties.
' The save buttons validate the form and then call SaveOffence, which writes the offence row and
' then one link row per grid row. OffenceID, is_Dirty and auto are shared across these methods:
' OffenceID = -1 means nothing is stored yet, is_Dirty gates saving, and auto suppresses the
' confirmation and success messages.
Partial Public Class Frmoffense
    Inherits System.Windows.Forms.Form

    Public Sub LoaddgvStudentsData(AMs() As String)
        ' Despite its name, this holds the distinct Class values of the students whose AM is in
        ' AMs; it is used only to narrow the duties to those classes.
        Dim ExtraDuty_TeacherNames As List(Of Object) = (From Students In Students_
                                                                Where AMs.Contains(CStr(Students("AM")))
                                                                Select Students("Class")).Distinct.ToList

        Dim tblExtraDutiesData As String = "SELECT * FROM tblExtraDuties WHERE dtApproved=1;"
        tblExtraDuties_ = RunSqlAccessR(tblExtraDutiesData, -10)
        ' Keeps only approved duties (dtApproved=1) whose dtClass is one of the selected students'
        ' classes.
        Dim listOfDuties = From ExtraDuty In tblExtraDuties_
                           Where ExtraDuty_TeacherNames.Contains(ExtraDuty.Field(Of String)("dtClass"))
                           Select New With {.dtClass = ExtraDuty("dtClass"),
                                            .dtTeacherName = ExtraDuty("dtTeacherName"),
                                            .dtType = ExtraDuty("dtType")}

        ' This is an inner join, so a selected student whose class has no approved duty gets no
        ' row and never reaches the grid.
        Dim StudentDuties = From Students In Students_
                        Join Duty In listOfDuties
                        On Students("Class") Equals Duty.dtClass
                        Where AMs.Contains(CStr(Students("AM")))
                        Order By Students("Class"), Students("LastName"), Students("FirstName")
                        Select StudentID = Students("StudentID"), [Class] = Students("Class"), AM = Students("AM"), LastName = Students("LastName"), FirstName = Students("FirstName"), Duty.dtTeacherName, Duty.dtType

        Dim Table As DataTable = Nothing

        ' Each student-duty pair becomes a one-row table whose last column is named SpDt(dtType).
        ' Merging on the StudentID key folds pairs for the same student into one row and adds each
        ' new duty column. For example, student 7 with duties of two types first gives a row with
        ' column X; the second table adds column Y and fills it on that same row. For two duties
        ' whose SpDt(dtType) is the same, the later teacher name overwrites the earlier one.
        For Each _duty In StudentDuties
            Dim dt As New DataTable
            dt.Columns.Add("StudentID", Type.GetType("System.Int32"))
            dt.Columns.Add("ΑΜ", Type.GetType("System.String"))
            dt.Columns.Add("Επίθετο", Type.GetType("System.String"))
            dt.Columns.Add("Όνομα", Type.GetType("System.String"))
            dt.Columns.Add("Τμήμα", Type.GetType("System.String"))
            dt.Columns.Add(SpDt(_duty.dtType), Type.GetType("System.String"))

            Dim dr As DataRow = dt.NewRow
            dr("StudentID") = _duty.StudentID
            dr("ΑΜ") = _duty.AM
            dr("Επίθετο") = _duty.LastName
            dr("Όνομα") = _duty.FirstName
            dr("Τμήμα") = _duty.Class
            dr(SpDt(_duty.dtType)) = _duty.dtTeacherName

            dt.Rows.Add(dr)

            ' The first table becomes the result and receives the key, so every later Merge
            ' matches rows by StudentID.
            If IsNothing(Table) Then
                Table = dt
                Table.PrimaryKey = New DataColumn() {Table.Columns("StudentID")}
            Else
                Table.Merge(dt)
            End If
        Next

        ' If no pairs were found, Table is still Nothing, the grid is unbound, and the column
        ' set-up below is skipped.
        dgvStudents.DataSource = Table

        If Not IsNothing(Table) Then
            llblOtherStudents.Visible = False
            dgvStudents.Columns.Item("StudentID").Visible = False
            ' Passing through AllCellsExceptHeader makes the Fill assignment a real change of mode
            ' each time, before the columns are resized.
            dgvStudents.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCellsExceptHeader
            dgvStudents.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            dgvStudents.AutoResizeColumns()
        End If
    End Sub

    Private Sub TxtOtherStudents_Click(sender As Object, e As EventArgs) Handles txtOtherStudents.Click
        ' Passes Nothing as the event args, so LlblOtherStudents_LinkClicked must not rely on e.
        LlblOtherStudents_LinkClicked(llblOtherStudents, Nothing)
    End Sub

    Private Sub DgvStudents_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvStudents.CellClick
        ' RowIndex -1 is the column header row, so header clicks are ignored.
        If e.RowIndex <> -1 Then
            LlblOtherStudents_LinkClicked(llblOtherStudents, Nothing)
        End If
    End Sub

    Private Sub Frmoffense_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Same two-step mode switch as in LoaddgvStudentsData, so the columns refit the new form
        ' width.
        dgvStudents.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCellsExceptHeader
        dgvStudents.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        dgvStudents.AutoResizeColumns()
    End Sub

    Private Sub CmdTempSave_Click(sender As Object, e As EventArgs) Handles cmdTempSave.Click
        ' A draft is written only when there are unsaved changes; SaveOffence(True) stores it with
        ' ofSavedTemp = 1 and leaves the form open.
        If is_Dirty Then
            If MsgBox("Επιλέγοντας " & cmdTempSave.Text & " η καταγγελία δεν υποβάλλεται. Αποθηκεύεται και σας δίνεται η δυνατότητ" &
                      "α επεξεργασίας και υποβολής της καταγγελίας σε μεταγενέστερο στάδιο." & vbNewLine &
                      "Θέλετε να προχωρήσετε με την " & cmdTempSave.Text & ";",
                      MsgBoxStyle.Information + MsgBoxStyle.YesNo, cmdTempSave.Text) = MsgBoxResult.Yes Then
                SaveOffence(True)
            Else
                MsgBox("Η " & cmdTempSave.Text & " δεν πραγματοποιήθηκε.",
                       MsgBoxStyle.Information, "Αποθήκευση")
            End If
        Else
            MsgBox("Δεν έχουν γίνει αλλαγές που να χρειάζονται αποθήκευση. " &
                   "Η αποθήκευση δεν πραγματοποιήθηκε.",
                   MsgBoxStyle.Information, "Αποθήκευση")
        End If
    End Sub

    Private Sub CmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        SaveKataggelia()
    End Sub

    Public Sub SaveKataggelia()
        ' Checks run in this order and stop at the first failure: students in the grid, a
        ' non-empty offence name, a name of at most 60 characters, and non-empty details.
        If dgvStudents.RowCount = 0 Then
            MsgBox("Δεν έχετε επιλέξει μαθητές. Η Υποβολή δεν μπορεί να πραγματοποιηθεί." & vbNewLine &
                   "Παρακαλώ επιλέξτε μαθητές και δοκιμάστε ξανά.",
                   MsgBoxStyle.Critical, "Επιλέξτε μαθητές")
        ElseIf txtOffenceName.Text = "" Then
            MsgBox("Δεν έχετε συμπληρώσει το πεδίο ""Παράπτωμα"". Η Υποβολή δεν μπορεί να πραγματοποιηθεί." & vbNewLine &
                   "Παρακαλώ συμπληρώστε το πεδίο και δοκιμάστε ξανά.",
                   MsgBoxStyle.Critical, "Επιλέξτε μαθητές")
        Else
            Dim TextMaxCharacters As Integer = 60
            If txtOffenceName.Text.Length > TextMaxCharacters Then
                MsgBox("Το πεδίο ""Παράπτωμα"" δεν μπορεί να ξεπερνά τους " & TextMaxCharacters & "χαρακτήρες. Η Υποβολή δεν μπορεί να πραγματοποιηθεί." & vbNewLine &
                   "Παρακαλώ διορθώστε και δοκιμάστε ξανά.",
                   MsgBoxStyle.Critical, "Επιλέξτε μαθητές")
            Else
                If txtOffenceDetails.Text = "" Then
                    MsgBox("Δεν έχετε συμπληρώσει το πεδίο ""Λεπτομέριες"". Η Υποβολή δεν μπορεί να πραγματοποιηθεί." & vbNewLine &
                             "Παρακαλώ συμπληρώστε το πεδίο και δοκιμάστε ξανά.",
                             MsgBoxStyle.Critical, "Επιλέξτε μαθητές")
                Else
                    Dim SavedTemp As Boolean = False
                    ' For an offence that is already stored, its ofSavedTemp flag is read so that
                    ' a draft can still be submitted even when nothing was changed since it was
                    ' saved.
                    If OffenceID <> -1 Then
                        Dim sql As String = "SELECT ofSavedTemp FROM tblOffences WHERE OffenceID=" & OffenceID & ";"
                        Dim OffenceData_ As DataTable = RunSqlAccessR(sql, -10)
                        SavedTemp = CBool(OffenceData_.Rows.Item(0).Item("ofSavedTemp"))
                    End If
                    If is_Dirty Or SavedTemp Then
                        Dim Result As MsgBoxResult = MsgBoxResult.Yes
                        ' When auto is set, the confirmation is skipped and Result stays Yes.
                        If Not auto Then
                            Result = MsgBox("Επιλέγοντας " & cmdSave.Text & " η καταγγελία υποβάλλεται στον αντίστοιχο Β.Δ." &
                                            " Υποβάλλεται και ΔΕΝ σας δίνεται ξανά η δυνατότητα επεξεργασίας της καταγγελία" &
                                            "ς." & vbNewLine &
                                            "Θέλετε να προχωρήσετε με την " & cmdSave.Text & ";",
                                            MsgBoxStyle.Information + MsgBoxStyle.YesNo, cmdSave.Text)
                        End If
                        If Result = MsgBoxResult.Yes Then
                            ' A submission is stored with ofSavedTemp = 0, and the form then
                            ' closes.
                            SaveOffence(False)
                            Me.Close()
                        Else
                            MsgBox("Η " & cmdSave.Text & " δεν πραγματοποιήθηκε.",
                                   MsgBoxStyle.Information, "Αποθήκευση")
                        End If
                    Else
                        MsgBox("Δεν έχουν γίνει αλλαγές που να χρειάζονται αποθήκευση. " &
                           "Η αποθήκευση δεν πραγματοποιήθηκε.",
                           MsgBoxStyle.Information, "Αποθήκευση")
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub SaveOffence(Temp As Boolean)
        Me.Cursor = Cursors.WaitCursor

        ' The label text is converted implicitly to DateTime.
        Dim dtDate As DateTime = lblDate.Text
        ' Quotes are doubled because each text value is concatenated inside a single-quoted SQL
        ' literal.
        Dim OffName As String = Replace(txtOffenceName.Text, "'", "''")         'Offence name
        Dim Detl As String = Replace(txtOffenceDetails.Text, "'", "''")
        Dim Info As String = Replace(txtOffenceAdditionalInfo.Text, "'", "''")


        Dim ofSugestions As String                                              'Sugestions
        Dim ofViewedByBD As Integer = 0                                         'BDViewed
        Dim ofViewedByTec As Integer = 0                                        'Teacher Viewed
        Dim ofViewedBySEA As Integer = 0                                        'SEAReportDate
        Dim ofSavedTemp As Integer = If(Temp, 1, 0)                             'SavedTemp
        Dim ofDate As String = dtOfDate.Value.ToString("yyyy/MM/dd")           'Date
        Dim ofLocation As String = Replace(cbOfLocation.Text, "'", "''")        'Location
        Dim ofTime As String = dtOfTime.Value.ToString("HH:mm")                 'Time

        Dim Students() As String = Nothing
        ' Builds an array of StudentID values with one slot per grid row, in row order; it stays
        ' Nothing when the grid is empty, and then no link rows are written.
        For Each Student As DataGridViewRow In dgvStudents.Rows
            ReDim Preserve Students(Student.Index)
            Students(Student.Index) = Student.Cells.Item("StudentID").Value
        Next


        Dim Sugestions() As String = Nothing                                    'Saving the Sugestions as a string (first, we create the array, then we add the values and finally we join them in sugestions, separated with ";")
        Dim ArrayIndex As Integer = 0
        ' Collects the text of each checked CheckBox in gbSugestions, in the order of the Controls
        ' collection. chkNotInc is skipped because its entry is the free text in
        ' txtOtherSugestion. For example, with chkSug1 labelled A, chkSug3 labelled B and other
        ' text C, ofSugestions becomes A;B;C.
        For Each _control As Control In gbSugestions.Controls
            If TypeOf _control Is CheckBox Then
                If CType(_control, CheckBox).Checked And CType(_control, CheckBox).Name <> chkNotInc.Name Then
                    ReDim Preserve Sugestions(ArrayIndex)
                    Sugestions(ArrayIndex) = CType(_control, CheckBox).Text
                    ArrayIndex += 1
                End If
            End If
        Next
        If txtOtherSugestion.Enabled And Not txtOtherSugestion.Text = "" Then
            ReDim Preserve Sugestions(ArrayIndex)
            Sugestions(ArrayIndex) = txtOtherSugestion.Text
        End If

        ofSugestions = Replace(Join(Sugestions, ";"), "'", "''")

        Dim NewOffenceID As Integer
        ' With no stored offence, a new tblOffences row is inserted, and the filed date comes from
        ' GetDateTimeFromSQLServer rather than from the local clock.
        If OffenceID = -1 Then
            Dim sql As String = "INSERT INTO tblOffences ( ofTeacherName, ofFiledDate, OffenceName, OffenceDetails, Offenc" &
                                "eAdditionalInfo, ofSugestions, ofSavedTemp, ofDate, ofLocation, ofTime) VALUES ('" & Replace(TeacherName, "'", "''") & "', '" & GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") & "','" & OffName & "','" & Detl & "', '" & Info & "', '" & ofSugestions & "', " & ofSavedTemp & ", '" & ofDate & "', '" & ofLocation & "', '" & ofTime & "');"
            RunSqlAccessR(sql, NewOffenceID)

            ' Every student link starts with the three viewed flags at 0, empty punishment texts,
            ' ofPun_SavedTemp = 1, and ofPun_Punished and ofPun_ContactParents at 0.
            If Not IsNothing(Students) Then
                For Each Student As String In Students
                    sql = "INSERT INTO tblOffences_Students (of_st_OffenceID, ofStudentID, ofViewedByBD, ofViewedByTec, ofViewedBySEA, ofPun_TeacherBD, ofPun_Comments, ofPun_Punishment, ofPun_SavedTemp, ofPun_Punished, ofPun_ContactParents, ofPun_ContactMeans, ofPun_ContactDate, ofPun_ContactTime) VALUES (" & NewOffenceID & "," & Student & "," & ofViewedByBD & ", " & ofViewedByTec & ", " & ofViewedBySEA & ", '', '', '', " & 1 & ", " & 0 & ", " & 0 & ", '', '', '');"
                    RunSqlAccessR(sql)
                Next
            End If

            ' Whatever NewOffenceID holds after the insert becomes OffenceID, so later saves take
            ' the UPDATE branch and Delete is enabled.
            OffenceID = NewOffenceID
            cmdDelete.Enabled = OffenceID <> -1

            If Not auto Then MsgBox("Η αποθήκευση ολοκληρώθηκε με επιτυχία.", MsgBoxStyle.Information, "Αποθήκευση")

        Else
            ' An existing offence gets its filed date refreshed to the server date, both in the
            ' label and in the UPDATE below.
            lblDate.Text = GetDateTimeFromSQLServer.ToString("dddd, dd MMMM yyyy")

            Dim sql As String = "UPDATE tblOffences SET ofFiledDate = '" & GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") & "', OffenceName = '" & OffName & "', OffenceDetails = '" & Detl & "', OffenceAdditionalInfo = '" & Info & "', ofSugestions = '" & ofSugestions & "', ofSavedTemp = " & ofSavedTemp & ", ofDate = '" & ofDate & "', ofLocation = '" & ofLocation & "', ofTime = '" & ofTime & "' WHERE OffenceID = " & OffenceID & ";"
            RunSqlAccessR(sql, -10)

            ' Links are replaced by delete-then-insert, so every student's punishment and viewed
            ' fields go back to the defaults above on each save.
            sql = "DELETE FROM tblOffences_Students WHERE of_st_OffenceID=" & OffenceID & ";"
            RunSqlAccessR(sql, -10)

            If Not IsNothing(Students) Then
                For Each Student As String In Students
                    sql = "INSERT INTO tblOffences_Students (of_st_OffenceID, ofStudentID, ofViewedByBD, ofViewedByTec, ofViewedBySEA, ofPun_TeacherBD, ofPun_Comments, ofPun_Punishment, ofPun_SavedTemp, ofPun_Punished, ofPun_ContactParents, ofPun_ContactMeans, ofPun_ContactDate, ofPun_ContactTime) VALUES (" & OffenceID & "," & Student & "," & ofViewedByBD & ", " & ofViewedByTec & ", " & ofViewedBySEA & ", '', '', '', " & 1 & ", " & 0 & ", " & 0 & ", '', '', '');"
                    RunSqlAccessR(sql)
                Next
            End If

            If Not auto Then MsgBox("Οι αλλαγές αποθηκεύτηκαν με επιτυχία.", MsgBoxStyle.Information, "Αποθήκευση")
        End If

        ' Clears the dirty state and removes a trailing (*) marker from the title, for example
        ' turning "Offence (*)" into "Offence " with the space kept.
        is_Dirty = False
        If Strings.Right(Me.Text, 3) = "(*)" Then Me.Text = Strings.Left(Me.Text, Me.Text.Length - 3)

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub ChkNotInc_CheckedChanged(sender As Object, e As EventArgs) Handles chkNotInc.CheckedChanged
        txtOtherSugestion.Enabled = chkNotInc.Checked
    End Sub

    Private Sub ChkNoSugestion_CheckedChanged(sender As Object, e As EventArgs) Handles chkNoSugestion.CheckedChanged
        ' While the other boxes are cleared, ChkSug_CheckedChanged is detached so that it does not
        ' recompute chkNoSugestion in the middle of the loop. Unchecking chkNotInc still runs
        ' ChkNotInc_CheckedChanged, which disables txtOtherSugestion.
        If sender.checked Then      'The user choose to uncheck every other sugestion
            For Each _control As Control In gbSugestions.Controls
                If TypeOf _control Is CheckBox Then
                    If CType(_control, CheckBox).Name <> chkNoSugestion.Name Then
                        RemoveHandler CType(_control, CheckBox).CheckedChanged, AddressOf ChkSug_CheckedChanged
                        CType(_control, CheckBox).Checked = False
                        AddHandler CType(_control, CheckBox).CheckedChanged, AddressOf ChkSug_CheckedChanged
                    End If
                End If
            Next
        Else                        'The user unchecked chkNoSugestion without choosing any other sugestion
            Dim Atleast1ChkIsChecked As Boolean = False
            For Each _control As Control In gbSugestions.Controls
                If TypeOf _control Is CheckBox Then
                    If CType(_control, CheckBox).Name <> chkNoSugestion.Name Then
                        Atleast1ChkIsChecked = Atleast1ChkIsChecked Or CType(_control, CheckBox).Checked
                    End If
                End If
            Next
            ' chkNoSugestion cannot be cleared on its own: with no other box checked, it checks
            ' itself again, and it goes off only when another suggestion is checked.
            If Not Atleast1ChkIsChecked Then
                chkNoSugestion.Checked = True
            End If
        End If
    End Sub

    Private Sub ChkSug_CheckedChanged(sender As Object, e As EventArgs) Handles chkSug1.CheckedChanged, chkSug2.CheckedChanged, chkSug3.CheckedChanged, chkSug4.CheckedChanged, chkSug5.CheckedChanged, chkNotInc.CheckedChanged
        ' Keeps chkNoSugestion as the inverse of the six boxes. For example, checking chkSug2
        ' clears it, and unchecking chkSug2 with nothing else checked sets it again. Its handler
        ' is detached first so that this update does not clear the other boxes.
        RemoveHandler chkNoSugestion.CheckedChanged, AddressOf ChkNoSugestion_CheckedChanged
        chkNoSugestion.Checked = Not (chkSug1.Checked Or chkSug2.Checked Or chkSug3.Checked Or chkSug4.Checked Or chkSug5.Checked Or chkNotInc.Checked)
        AddHandler chkNoSugestion.CheckedChanged, AddressOf ChkNoSugestion_CheckedChanged
    End Sub

    Private Sub CmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click
        ' Does nothing for an offence that was never stored; it removes the offence row first and
        ' then its student links.
        If OffenceID <> -1 Then
            Dim Result = MsgBox("Θέλετε σίγουρα να διαγράψετε την καταγγελία;", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Διαγρ" &
                            "αφή")
            If Result = MsgBoxResult.Yes Then
                Me.Cursor = Cursors.WaitCursor
                Dim sql As String = "DELETE FROM tblOffences WHERE OffenceID=" & OffenceID & ";"
                RunSqlAccessR(sql, -10)
                sql = "DELETE FROM tblOffences_Students WHERE of_st_OffenceID=" & OffenceID & ";"
                RunSqlAccessR(sql, -10)
                Me.Cursor = Cursors.Default
                MsgBox("Η διαγραφή ολοκληρώθηκε με επιτυχία", MsgBoxStyle.Information, "Διαγραφή")
                Me.Close()
            Else
                MsgBox("Η διαγραφή δεν πραγματοποιήθηκε.", MsgBoxStyle.Information, "Διαγραφή")
            End If
        End If
    End Sub

    Private Sub CmdEnableEditing_Click(sender As Object, e As EventArgs) Handles cmdEnableEditing.Click
        EnableEditing(sender)
    End Sub
End Class
