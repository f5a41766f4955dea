' Drives the punishment panel of the offence form: it toggles the panel, fills the student picker
' and writes parent-contact details straight to tblOffences_Students as the user changes them.
' Showing the panel calls LoadDataForPunishment, which binds cbPun_Students to a two-column table
' whose StudentID 0 row stands for "all students". UpdateContactParents relies on that binding:
' row 0 of a multi-row list means every listed student, and any other row means one student. The
' contact handlers and CmdPunishClick share the is_Dirty flag and the "(*)" title marker, clearing
' both after a load or a write.
Partial Public Class Frmoffense
    Inherits System.Windows.Forms.Form

    Private Sub CmdPunish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPunish.Click
        CmdPunishClick()
    End Sub

    Public Sub CmdPunishClick()
        ' The panel's visibility flips on each call, and whole-offence editing is allowed only
        ' while the panel is hidden, so the two views cannot both be editable.
        pnlPunishment.Visible = Not pnlPunishment.Visible
        cmdEnableEditing.Enabled = Not pnlPunishment.Visible
        If pnlPunishment.Visible Then
            cmdPunish.Text = "Επιστροφή στην Καταγγελία"
            txtPun_Comments.ReadOnly = False
            txtPun_Other.ReadOnly = False
            chkContactParents.AutoCheck = True
        ElseIf cmdPun_EnableEditing.Visible Then
            cmdPunish.Text = "Εμφάνιση/Επιβολή Ποινής"
        Else
            cmdPunish.Text = "Εμφάνιση Ποινής"
        End If

        ' An OffenceID of -1 means there is no stored offence, so there are no linked students to
        ' load.
        If OffenceID <> -1 Then
            LoadDataForPunishment()
        End If
        is_Dirty = False
        ' A trailing "(*)" in the title marks unsaved changes; it is cut off here because the flag
        ' was just cleared.
        If Microsoft.VisualBasic.Right(Me.Text, 3) = "(*)" Then
            Me.Text = Microsoft.VisualBasic.Left(Me.Text, Me.Text.Length - 3)
        End If
    End Sub

    Public Sub LoadDataForPunishment()
        Dim ReadOnlyMode As Boolean = False
        Dim SQL As String
        Dim Table As DataTable
        Dim userPrivilages As Integer = 5
        ' Single quotes in the stored GUID are doubled so the value stays inside the SQL string
        ' literal.
        SQL = "SELECT userPrivilages FROM tblUsers WHERE xGUID='" & Replace(My.Settings.xGUID, "'", "''") & "'"
        Table = RunSqlAccessR(SQL, -10, 0)
        ReadOnlyMode = Table.Rows(0).Item("userPrivilages") = 0
        userPrivilages = Table.Rows(0).Item("userPrivilages")

        SQL = "SELECT ofStudentID FROM tblOffences_Students WHERE of_st_OffenceID=" & OffenceID & ";"
        Table = RunSqlAccessR(SQL, -10, 0)

        ' The array stays Nothing when the offence has no linked students, which is why the
        ' IsNothing test follows.
        Dim OfStudentsIDs() As String = Nothing
        Dim counter As Integer = 0
        For Each Row As DataRow In Table.Rows()
            ' ReDim Preserve grows the array by one slot per row, keeping the IDs already copied.
            ReDim Preserve OfStudentsIDs(counter)
            OfStudentsIDs(counter) = Row.Item("ofStudentID")
            counter += 1
        Next

        If Not IsNothing(OfStudentsIDs) Then
            If OfStudentsIDs.Length > 0 Then
                Dim frmOffences As New frmViewEditOffences(-1)

                ' Collects the distinct classes of the offence's students; IDs are compared as
                ' strings because the array holds strings.
                Dim grpn = (From Students In Students_
                            Where OfStudentsIDs.Contains(CStr(Students.Field(Of Integer)("StudentID"))) =
                            True
                            Order By Students("Class")
                            Select Students("Class")).Distinct.ToList

                SQL = "SELECT * FROM tblExtraDuties WHERE dtApproved=1;"
                Dim TableExtraDuties As DataTable = RunSqlAccessR(SQL, -10, 0)
                ' Keeps only approved extra duties whose class is one of those student classes.
                Dim ExtraDuties = From ExtraDuty In TableExtraDuties
                                  Where grpn.Contains(ExtraDuty.Field(Of String)("dtClass")) = True
                                  Order By ExtraDuty("dtClass")
                                  Select dtClass = ExtraDuty("dtClass"), dtTeacherName = ExtraDuty("dtTeacherName"), dtType = ExtraDuty("dtType")

                ' Joining on class keeps only the offence's students whose class has an approved
                ' extra duty.
                Dim Student = From Students In Students_
                              Join Duty In ExtraDuties On Students("Class") Equals Duty.dtClass
                              Where OfStudentsIDs.Contains(CStr(Students.Field(Of Integer)("StudentID"))) = True

                Dim qPunStudents = (
                From a In Student
                 Order By a.Students("Class"),
                 a.Students("LastName"),
                     a.Students("FirstName")
                Select StudentID = a.Students("StudentID"),
                       [Class] = a.Students("Class"),
                       AM = a.Students("AM"),
                       LastName = a.Students("LastName"),
                       FirstName = a.Students("FirstName")).Distinct()

                Dim PunStudents As New DataTable
                PunStudents.Columns.Add("StudentID", Type.GetType("System.Int32"))
                PunStudents.Columns.Add("Μαθητής", Type.GetType("System.String"))
                Dim NewRow As DataRow = PunStudents.NewRow()
                ' The StudentID 0 row is added only when there is more than one student. For
                ' example, students 12 and 15 give three rows: 0, 12 and 15.
                If qPunStudents.Count > 1 Then
                    NewRow.Item("StudentID") = 0
                    NewRow.Item("Μαθητής") = "Όλοι οι μαθητές (τμημάτων των οποίων έχετε την υπευθυνότητα)"
                    PunStudents.Rows.Add(NewRow)
                End If
                For Each PunStudent In qPunStudents
                    NewRow = PunStudents.NewRow()
                    NewRow.Item("StudentID") = PunStudent.StudentID
                    NewRow.Item("Μαθητής") = PunStudent.Class & " " & PunStudent.AM & " " & PunStudent.LastName & " " & PunStudent.FirstName
                    PunStudents.Rows.Add(NewRow)
                Next
                ' If no student's class has an approved duty, the list falls back to every student
                ' linked to the offence, again led by a 0 row when there are several.
                If PunStudents.Rows.Count = 0 Then
                    If OfStudentsIDs.Count > 1 Then
                        NewRow.Item("StudentID") = 0
                        NewRow.Item("Μαθητής") = "Όλοι οι μαθητές (που εμπλέκονται στην καταγγελία)"
                        PunStudents.Rows.Add(NewRow)
                    End If
                    For Each OfStudentsID As String In OfStudentsIDs
                        NewRow = PunStudents.NewRow()
                        Dim qPunStudent = From Students In Students_
                                          Where CBool((OfStudentsID = Students.Field(Of Integer)("StudentID"))) = True
                                          Order By Students("Class"),
                                          Students("LastName"), Students("FirstName")
                                          Select StudentID = Students("StudentID"),
                                                 [Class] = Students("Class"),
                                                 AM = Students("AM"),
                                                 LastName = Students("LastName"),
                                                 FirstName = Students("FirstName")
                                          Distinct
                        ' Each ID from tblOffences_Students is looked up in Students_ and its
                        ' first match is used for the display text.
                        NewRow.Item("StudentID") = qPunStudent(0).StudentID
                        NewRow.Item("Μαθητής") = qPunStudent(0).Class & " " & qPunStudent(0).AM & " " &
                            qPunStudent(0).LastName & " " & qPunStudent(0).FirstName
                        PunStudents.Rows.Add(NewRow)
                    Next
                End If
                cbPun_Students.ValueMember = "StudentID"
                cbPun_Students.DisplayMember = "Μαθητής"

                cbPun_Students.DataSource = PunStudents
                ' A single item means a single student with no "all" row, so there is nothing to
                ' choose.
                If cbPun_Students.Items.Count = 1 Then
                    cbPun_Students.Enabled = False
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' ItemCheck fires before the check state changes, so the new state is read from e.NewValue. A
    ''' CheckState converts to False only when it is Unchecked.
    ''' </summary>
    Private Sub ChklbPunishment_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chklbPunishment.ItemCheck
        'Ανάλογα με το αν είναι τικαρισμένο ή ανεπίλεκτο το πρώτο στοιχείο ενεργοποιεί/απενεργοποιεί
        If e.Index = 0 Then
            ' The first list item controls the three combos for the number of days, the per-day
            ' value and the suspension choice.
            cbPun_No.Enabled = e.NewValue
            cbPun_PerDay.Enabled = e.NewValue
            cbPun_SusPar.Enabled = e.NewValue
            ' This loop runs on both checking and unchecking item 0. It resets the days and
            ' suspension combos to their first entry and fills any other empty combo, except
            ' contact means, with its first entry.
            For Each ctl As Object In pnlPunishment.Controls
                If TypeOf ctl Is System.Windows.Forms.ComboBox Then
                    Dim cb As System.Windows.Forms.ComboBox = DirectCast(ctl, System.Windows.Forms.ComboBox)
                    Select Case cb.Name
                        Case "cbPun_No" 'Αριθμός μέρες
                            cb.SelectedIndex = 0
                        Case "cbPun_PerDay"
                            ' The per-day combo keeps an existing choice and defaults to its
                            ' second entry only when nothing is selected.
                            If cb.SelectedIndex = -1 Then cb.SelectedIndex = 1
                        Case "cbPun_SusPar"
                            cb.SelectedIndex = 0
                    End Select
                    If cb.Name <> "cbPun_ContactMeans" Then
                        If cb.SelectedIndex = -1 Then
                            If cb.Name = cbPun_PerDay.Name Then
                                ' The SelectedIndexChanged handler is detached around the forced
                                ' selection so it does not react to this programmatic change, then
                                ' it is reattached.
                                RemoveHandler cbPun_PerDay.SelectedIndexChanged, AddressOf CbPun_PerDay_SelectedIndexChanged
                            End If
                            cb.SelectedIndex = 0
                            If cb.Name = cbPun_PerDay.Name Then
                                AddHandler cbPun_PerDay.SelectedIndexChanged, AddressOf CbPun_PerDay_SelectedIndexChanged
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' The last list item enables the free-text "other" field and moves focus to it.
        If e.Index = chklbPunishment.Items.Count - 1 Then
            txtPun_Other.Enabled = e.NewValue
            If txtPun_Other.Enabled Then txtPun_Other.Focus()
        End If
    End Sub


    Private Sub ChkContactParents_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkContactParents.CheckedChanged
        ' Enabling contact means selects its first entry when nothing is chosen. That change
        ' raises SelectedIndexChanged, whose handler also calls UpdateContactParents, so the
        ' update can run twice.
        cbPun_ContactMeans.Enabled = chkContactParents.Checked
        If cbPun_ContactMeans.Enabled And cbPun_ContactMeans.SelectedIndex = -1 Then
            cbPun_ContactMeans.SelectedIndex = 0
        End If
        dtPun_ContactDate.Enabled = chkContactParents.Checked
        dtPun_ContactTime.Enabled = chkContactParents.Checked
        ' AllowSetDirty is turned off before the immediate database write.
        AllowSetDirty = False
        UpdateContactParents()
    End Sub

    ''' <summary>
    ''' Writes parent-contact fields immediately. When contact is unchecked, the means and time are
    ''' written as empty strings and the date as null.
    ''' </summary>
    Private Sub UpdateContactParents()
        Me.Cursor = Cursors.WaitCursor
        Dim SQL As String
        Dim ContactParents As Integer = If(chkContactParents.Checked, 1, 0)
        Dim ContactMeans As String = ""
        Dim ContactDate As String = ""
        Dim ContactTime As String = ""
        If ContactParents = 1 Then
            ContactMeans = cbPun_ContactMeans.Text.Replace("'", "''")
            ' The date is formatted as yyyy/MM/dd inside a quoted literal. For example, 5 March
            ' 2024 becomes '2024/03/05'.
            ContactDate = dtPun_ContactDate.Value.ToString("yyyy/MM/dd")
            'Το ToString("HH") εδώ επιστρέφει την ώρα σε
            'μορφή 24 ωρου, για αυτό και η χρήση του "HH" αντί "hh"
            If cbPun_ContactMeans.SelectedIndex <> 2 Then
                ContactTime = dtPun_ContactTime.Value.ToString("HH:mm")
            End If
        End If
        ' Index 0 is the "all" row only when the list has more than one item. With a single
        ' student, index 0 is that student, so the update targets one row.
        If cbPun_Students.SelectedIndex <> 0 Or cbPun_Students.Items.Count = 1 Then
            Dim StudentID As Integer = cbPun_Students.SelectedValue
            SQL = "UPDATE tblOffences_Students SET " &
                    If(ContactParents = 1,
                       "ofPun_ContactParents = " & ContactParents & ", ofPun_ContactMeans = '" & ContactMeans &
                        "', ofPun_ContactDate = '" & ContactDate & "', ofPun_ContactTime = '" & ContactTime & "'",
                        "ofPun_ContactParents = " & ContactParents & ", ofPun_ContactMeans = '" & ContactMeans &
                        "', ofPun_ContactDate = null, ofPun_ContactTime = '" & ContactTime & "'") &
                    " WHERE of_st_OffenceID = " & OffenceID & " AND ofStudentID= " & StudentID & ";"
            Call RunSqlAccessR(SQL, -10, 0)
        Else
            ' Each item is a bound DataRowView, and Item(0) is its StudentID. For example, with
            ' items 0, 12 and 15, two UPDATEs run, for students 12 and 15.
            For Each Item In cbPun_Students.Items
                If Item(0) <> 0 Then
                    Dim StudentID As Integer = Item(0)
                    SQL = "UPDATE tblOffences_Students SET " &
                            If(ContactParents = 1,
                               "ofPun_ContactParents = " & ContactParents & ", ofPun_ContactMeans = '" & ContactMeans &
                                "', ofPun_ContactDate = '" & ContactDate & "', ofPun_ContactTime = '" & ContactTime & "'",
                                "ofPun_ContactParents = " & ContactParents & ", ofPun_ContactMeans = '" & ContactMeans &
                                "', ofPun_ContactDate = null, ofPun_ContactTime = '" & ContactTime & "'") &
                            " WHERE of_st_OffenceID = " & OffenceID & " AND ofStudentID= " & StudentID & ";"
                    Call RunSqlAccessR(SQL, -10, 0)
                End If
            Next
        End If
        ' After the direct write, the unsaved marker is cleared as in CmdPunishClick.
        is_Dirty = False
        If Microsoft.VisualBasic.Right(Me.Text, 3) = "(*)" Then
            Me.Text = Microsoft.VisualBasic.Left(Me.Text, Me.Text.Length - 3)
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CbPun_ContactMeans_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPun_ContactMeans.SelectedIndexChanged
        ' Contact-means entry 2 hides the time picker, and UpdateContactParents then leaves the
        ' time empty.
        If cbPun_ContactMeans.SelectedIndex = 2 Then
            'Αν έχει επιλεχθεί έντυπο δεν επιτρέπεται να επιλεχθεί ώρα
            dtPun_ContactTime.Visible = False
        Else
            dtPun_ContactTime.Visible = True
        End If
        AllowSetDirty = False
        UpdateContactParents()
    End Sub
    Private Sub CmdPun_TempSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPun_TempSave.Click
        ' Saving is offered only when is_Dirty is set. After the user confirms,
        ' SavePunishment(True) performs the temporary save, which leaves the record open for later
        ' submission.
        If is_Dirty Then
            If MsgBox("Επιλέγοντας " & cmdPun_TempSave.Text & " το ΠΜ δεν υποβάλλεται. Αποθηκεύεται και σας " &
                      "δίνεται η δυνατότητα επεξεργασίας και υποβολής του ΠΜ σε μεταγενέστερο στάδιο." & vbNewLine &
                      "Θέλετε να προχωρήσετε με την " & cmdPun_TempSave.Text & ";",
                      vbInformation + vbYesNo, cmdTempSave.Text) = MsgBoxResult.Yes Then
                Call SavePunishment(True)
            Else
                MsgBox("Η " & cmdPun_TempSave.Text & " δεν πραγματοποιήθηκε.",
                       vbInformation + vbOKOnly, "Αποθήκευση")
            End If
        Else
            MsgBox("Δεν έχουν γίνει αλλαγές που να χρειάζονται αποθήκευση. " &
                   "Η αποθήκευση δεν πραγματοποιήθηκε.", vbInformation + vbOKOnly, "Αποθήκευση")
        End If
    End Sub
    Private Sub CmdPun_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPun_Save.Click
        ' The final save is handed to SaveTimoria.
        SaveTimoria()
    End Sub
End Class
