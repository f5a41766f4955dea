' Lets a teacher turn a student's recorded absences into delay-absence entries for one subject,
' remove them again, and turn accumulated lateness into an offence with a punishment. The current
' rows of dgvStudents and dgvSubjects drive two lists: dgvDatesPeriods offers candidate absences
' from the cached Absence_ table, and dgvAddedAbsence shows rows already in Absence_Delay_. Adding
' or deleting runs SQL through RunSqlAccessR, then reloads the subjects grid and recolours the
' students. Punishing reads unpunished delays from the database and creates an offence and then a
' punishment through two Frmoffense instances. It then links each absence to that offence in
' Absence_Delay_Punishments, whose IDs the next punishment query excludes.
Imports System.Data.OleDb

Partial Public Class FrmAbsence_Delay
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the candidate list for the selected student and subject from in-memory tables only;
    ''' the database is not queried here.
    ''' </summary>
    Private Sub LoaddgvDatesPeriods()
        If Not IsNothing(dgvSubjects.CurrentRow) And Not IsNothing(dgvStudents.CurrentRow) Then
            Dim CSID As Integer = dgvStudents.CurrentRow.Cells("ID").Value
            Dim sID As String = dgvSubjects.CurrentRow.Cells("Μάθημα").Value

            ' StudentChoices_ is copied on first use, before any query below runs.
            If IsNothing(StudentChoices_) Then CopyTableStudentChoices_()
            ' The student's classes are merged with every TmSynd that the subject's timetable rows
            ' use, so an absence qualifies when its TmSynd matches either a class of the student
            ' or a group in which the subject is taught.
            Dim Classes As List(Of Object) = (From s In Students_.AsEnumerable Where s.Item("StudentID") = CSID Select s.Item("Class")).Distinct.ToList
            Dim Xoreuomenomathima As List(Of Object) = (From sc In TimeTable_.AsEnumerable Where sc.Item("Subject") = sID Select sc.Item("TmSynd")).Distinct.ToList
            Dim Classes_Xoreuomenomathima As List(Of Object) = Classes.Union(Xoreuomenomathima).ToList
            ' Each absence is keyed as its date and period joined by a space, so rows with the
            ' same date but different periods count as different entries.
            Dim Absence_AbsenceDates As List(Of String) = (From a1 In Absence_.AsEnumerable Where a1.Item("StudentID") = CSID And a1.Item("Subject") = sID Select Join({a1.Item("AbDate"), a1.Item("Period")}, " ")).Distinct.ToList
            Dim AbsenceDelay_AbsenceDates As List(Of String) = (From a1 In Absence_Delay_.AsEnumerable Where a1.Item("StudentID") = CSID And a1.Item("Subject") = sID Select Join({a1.Item("AbDate"), a1.Item("Period")}, " ")).Distinct.ToList
            Dim Absences As List(Of String) = Absence_AbsenceDates.Union(AbsenceDelay_AbsenceDates).ToList
            ' Only absences whose TmSynd is in that combined list, and whose date and period are not
            ' added yet, are offered, newest first.
            Dim Classes_Xoreuomenomathima_Absences = (From a In Absence_.AsEnumerable Join j In Classes_Xoreuomenomathima On a.Item("TmSynd") Equals j Where a.Item("StudentID") = CSID AndAlso Not AbsenceDelay_AbsenceDates.Contains(Join({a.Item("AbDate"), a.Item("Period")}, " ")) Order By a.Item("AbDate") Descending Select New With {.TmSynd = a.Item("TmSynd"), .AbDate = a.Item("AbDate"), .Period = a.Item("Period")}).Distinct.ToList
            ' Typed columns let the grid sort by real date and numeric period instead of by text.
            Dim tbl = New DataTable()
            tbl.Columns.Add("Τμ/Συνδ", Type.GetType("System.String"))
            tbl.Columns.Add("Ημερομηνία", Type.GetType("System.DateTime"))
            tbl.Columns.Add("Περίοδος", Type.GetType("System.Int32"))
            For Each item In Classes_Xoreuomenomathima_Absences
                Dim NewRow As DataRow = tbl.NewRow()
                NewRow.Item("Τμ/Συνδ") = item.TmSynd
                NewRow.Item("Ημερομηνία") = item.AbDate
                NewRow.Item("Περίοδος") = item.Period
                tbl.Rows.Add(NewRow)
            Next
            dgvDatesPeriods.DataSource = tbl
            ' Shows the abbreviated weekday before day/month/year.
            dgvDatesPeriods.Columns.Item("Ημερομηνία").DefaultCellStyle.Format = "ddd dd/MM/yyyy"

        Else
            ' Clears the list when either selection is missing, so no candidate from a previous
            ' student stays on screen.
            dgvDatesPeriods.DataSource = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Writes the selected candidate into Absence_Delay; dgvDatesPeriods double-clicks also come
    ''' through here.
    ''' </summary>
    Private Sub BtnAddAbsence_Click(sender As Object, e As EventArgs) Handles btnAddAbsence.Click

        If IsNothing(dgvSubjects.CurrentRow) Or IsNothing(dgvStudents.CurrentRow) Or IsNothing(dgvDatesPeriods.CurrentRow) Then
            MessageBox.Show("Δεν υπάρχουν αρκετά στοιχεία για καταχώριση απουσίας.", "Ακύρωση Καταχώρισης Απουσίας",
                            MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1,
                            MessageBoxOptions.ServiceNotification, False)
        Else
            ' The Α.Π. value of the subject row must be positive before an absence may be added;
            ' otherwise the user is told that there are not enough delay minutes.
            Dim sID As Integer = dgvSubjects.CurrentRow.Cells("Α.Π.").Value
            If sID > 0 Then
                Dim sql As String
                Dim ID As Integer = dgvStudents.CurrentRow.Cells("ID").Value
                Dim sSubject As String = dgvSubjects.CurrentRow.Cells("Μάθημα").Value
                Dim sPeriod As Integer = dgvDatesPeriods.CurrentRow.Cells("Περίοδος").Value
                Dim dtpAbDate As Date = dgvDatesPeriods.CurrentRow.Cells("Ημερομηνία").Value
                ' A fixed year/month/day text keeps the inserted date independent of the current
                ' culture.
                Dim sAbDate As String = dtpAbDate.ToString("yyyy/MM/dd")
                Dim sTmSynd As String = dgvDatesPeriods.CurrentRow.Cells("Τμ/Συνδ").Value
                ' Single quotes in text values are doubled, so a'b is stored as a''b. Every flag
                ' column and tblOffences_StudentsID start at zero.
                sql = "INSERT INTO Absence_Delay
           (StudentID
           ,AbDate
           ,TmSynd
           ,Subject
           ,Period
           ,Teacher
           ,Delay
           ,ExcusePermit
           ,Uniform
           ,Disturb
           ,GoneToActivity
            ,Suspended
            ,Suspended_home
            ,tblOffences_StudentsID)
     VALUES
           (" & ID & "
           ,'" & sAbDate & "'
           ,'" & Replace(sTmSynd, "'", "''") & "'
           ,'" & Replace(sSubject, "'", "''") & "'
           ," & sPeriod & "
           ,'" & Replace(TeacherName, "'", "''") & "'
           ," & 0 & "
           ," & 0 & "
           ," & 0 & "
           ," & 0 & "
           ," & 0 & "
           ," & 0 & "
           ," & 0 & "
           ," & 0 & ")"
                ' After the insert the cached views are refreshed, so the added date drops out of
                ' the candidates on the next load.
                RunSqlAccessR(sql, -10, 0)
                LoaddgvSubjects()
                AddColoursToStudents()
            Else
                MessageBox.Show("Δεν υπάρχουν αρκετά λεπτά καθυστέρησης για καταχώριση απουσίας.", "Ακύρωση Καταχώρισης Απουσίας",
                                MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1,
                                MessageBoxOptions.ServiceNotification, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lists the Absence_Delay_ rows for the selected student and subject. With no selection the
    ''' grid keeps its previous contents.
    ''' </summary>
    Private Sub LoaddgvAddedAbsence()
        If Not IsNothing(dgvSubjects.CurrentRow) And Not IsNothing(dgvStudents.CurrentRow) Then
            Dim CSID As Integer = dgvStudents.CurrentRow.Cells("ID").Value
            Dim sID As String = dgvSubjects.CurrentRow.Cells("Μάθημα").Value
            Dim Added_Absences = (From Absence In Absence_Delay_.AsEnumerable Where Absence.Item("StudentID") = CSID And
                                  Absence.Item("Subject") = sID Select New With {.Absence_DelayID = Absence.Item("Absence_DelayID"), .TmSynd = Absence.Item("TmSynd"), .AbDate = Absence.Item("AbDate"), .Period = Absence.Item("Period")})
            Dim tbl = New DataTable()
            ' Absence_DelayID travels in the table because DeleteAddedAbsence reads it to build
            ' its DELETE.
            tbl.Columns.Add("Absence_DelayID", Type.GetType("System.Int32"))
            tbl.Columns.Add("Τμ/Συνδ", Type.GetType("System.String"))
            tbl.Columns.Add("Ημερομηνία", Type.GetType("System.DateTime"))
            tbl.Columns.Add("Περίοδος", Type.GetType("System.Int32"))
            For Each item In Added_Absences
                Dim NewRow As DataRow = tbl.NewRow()
                NewRow.Item("Absence_DelayID") = item.Absence_DelayID
                NewRow.Item("Τμ/Συνδ") = item.TmSynd
                NewRow.Item("Ημερομηνία") = item.AbDate
                NewRow.Item("Περίοδος") = item.Period
                tbl.Rows.Add(NewRow)
            Next
            dgvAddedAbsence.DataSource = tbl
            dgvAddedAbsence.Columns.Item("Ημερομηνία").DefaultCellStyle.Format = "ddd dd/MM/yyyy"
        End If
    End Sub

    Private Sub DgvDatesPeriods_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvDatesPeriods.CellDoubleClick
        ' The handler ignores sender and e, so passing Nothing is enough.
        BtnAddAbsence_Click(Nothing, Nothing)
    End Sub

    Private Sub DgvAddedAbsence_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvAddedAbsence.CellDoubleClick
        DeleteAddedAbsence()
    End Sub

    ''' <summary>
    ''' Deletes the selected added absence after a Yes/No confirmation. Both the grid double-click
    ''' and cmdDelete call this method.
    ''' </summary>
    Private Sub DeleteAddedAbsence()
        If Not IsNothing(dgvAddedAbsence.CurrentRow) Then
            If MessageBox.Show("Σίγουρα θέλετε να διαγράψετε την επιλεγμένη Απουσία;", "Διαγραφή",
                               MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                Dim sql As String
                Dim Absence_DelayID As Integer = dgvAddedAbsence.CurrentRow.Cells("Absence_DelayID").Value
                ' The row is removed by its key alone, so the student or subject selection does
                ' not matter here.
                sql = "DELETE FROM Absence_Delay WHERE Absence_DelayID=" & Absence_DelayID
                RunSqlAccessR(sql, -10, 0)
                LoaddgvSubjects()
                MessageBox.Show("Η διαγραφή ολοκληρώθηκε με επιτυχία.", "Διαγραφή",
                                MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                AddColoursToStudents()
            Else
                MessageBox.Show("Η διαγραφή ακυρώθηκε.", "Διαγραφή",
                                MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If

        End If
    End Sub

    Private Sub CmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click
        DeleteAddedAbsence()
    End Sub

    ''' <summary>
    ''' Opens the student's absence details as a modal dialog, showing totals and not only the
    ''' current teacher's entries.
    ''' </summary>
    Private Sub dgvStudents_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvStudents.CellDoubleClick
        Me.Cursor = Cursors.WaitCursor
        Dim StudentID As Integer = dgvStudents.CurrentRow.Cells("ID").Value
        Using dlg As New frmStudentAbsenceDetails
        With dlg
            .chkCurrentTeacherOnly.Checked = False
            .chkShowTotalAbsents.Checked = True
            .lblID.Text = StudentID
            .ShowDialog()
            ' The wait cursor is reset only after the dialog closes.
            Me.Cursor = Cursors.Default
        End With
        End Using
    End Sub
    ''' <summary>
    ''' Builds one offence from all unpunished delays of the student up to the clicked one.
    ''' </summary>
    Private Sub CmdAddPunishment_Click(sender As Object, e As EventArgs) Handles cmdAddPunishment.Click
        Me.Cursor = Cursors.WaitCursor
        If Not IsNothing(dgvStudents.CurrentCell) Then
            Dim currCell = dgvStudents.CurrentCell
            ' Only cells right of the Καθυστερήσεις column are accepted, and only if they hold
            ' text without "ofID: ". Cells already linked to an offence are rejected that way.
            If Not IsDBNull(currCell.Value) AndAlso currCell.ColumnIndex > dgvStudents.Columns("Καθυστερήσεις").Index AndAlso currCell.Value <> "" AndAlso currCell.Value.ToString.IndexOf("ofID: ") = -1 Then
                Dim saving As Boolean = False
                Try
                    Dim pos = currCell.Value.ToString.IndexOf("ID: ")
                    ' The absence ID is the text after "ID: ": for "... ID: 57", Remove drops
                    ' everything up to and including the marker and leaves 57. If the marker is
                    ' missing, CInt fails and the catch reports that the cell holds no delay.
                    Dim AbsenceID = CInt(currCell.Value.ToString.Remove(0, pos + 4))
                    Dim studentId = CInt(dgvStudents.Item("ID", currCell.RowIndex).Value)
                    Dim AM = CInt(dgvStudents.Item("ΑΜ", currCell.RowIndex).Value)
                    ' Delays already linked in Absence_Delay_Punishments are excluded, and the
                    ' rest come in date then period order.
                    Dim sql = "SELECT AbsenceID, StudentID, AbDate, Subject, Period, Teacher, Delay FROM Absence WHERE AbsenceID NOT IN " &
                        "(SELECT AbsenceID FROM Absence_Delay_Punishments) AND  StudentID =" & studentId & " AND Delay>0 ORDER BY AbDate, Period"
                    Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)
                    Dim lst As New List(Of Integer)
                    ' IDs are collected in order until the clicked absence is reached. Earlier
                    ' unpunished delays therefore go into the same offence, and if the clicked ID
                    ' is not returned, all of them do.
                    For Each dr As DataRow In dt.Rows
                        lst.Add(dr.Item("AbsenceID"))
                        If dr.Item("AbsenceID") = AbsenceID Then
                            Exit For
                        End If

                    Next
                    ' An empty list means every delay of the student is already punished.
                    If lst.Count > 0 Then
                        Dim rowIndex = currCell.RowIndex
                        Dim colIndex = currCell.ColumnIndex + 1
                        saving = True
                        SavePunishment(AM, lst)
                        ' SavePunishment reloads dgvStudents, so the remembered position, one
                        ' column to the right, is pulled back inside the new row and column counts
                        ' before it is reselected.
                        Do While dgvStudents.RowCount <= rowIndex And dgvStudents.RowCount > 0
                            rowIndex -= 1
                        Loop
                        Do While dgvStudents.ColumnCount <= colIndex And dgvStudents.ColumnCount > 0
                            colIndex -= 1
                        Loop
                        dgvStudents.CurrentCell = dgvStudents.Item(colIndex, rowIndex)
                    Else
                        MsgBox("Ο μαθητής έχει ήδη τιμωρηθεί για τις καθυστερήσεις.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Ενημέρωση")
                    End If
                Catch ex As Exception
                    ' saving tells failures inside SavePunishment apart from a cell that could not
                    ' be parsed.
                    If saving Then
                        MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Σφάλμα")
                    Else
                        MsgBox("Αδύνατη αποθήκευση. Το κελί που επιλέξατε δεν περιέχει καθυστέρηση.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Σφάλμα")
                    End If
                End Try
            Else
                MsgBox("Αδύνατη αποθήκευση. Το κελί που επιλέξατε δεν περιέχει καθυστέρηση.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Σφάλμα")
            End If
            ' Refreshes whatever depends on the student selection, whichever branch ran.
            DgvStudents_SelectionChanged(dgvStudents, Nothing)
        End If
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Creates the offence, then the punishment, then the links. Links are written only after
    ''' OffenceID is known.
    ''' </summary>
    Private Sub SavePunishment(ByVal AM As Integer, ByVal AbsenceIds As List(Of Integer))
        Me.Cursor = Cursors.WaitCursor
        Dim kat As New Frmoffense(-1)
        Dim AMs As String() = {CStr(AM)}
        Dim sql As String
        Dim Dt As DataTable
        Dim totalD = 0
        Dim Ktg = ""
        ' Each absence adds one detail line, separated by CRLF, and its delay minutes go into
        ' totalD. For example, delays of 5 and 7 minutes give two lines and 12 minutes in all.
        For Each AbsID In AbsenceIds
            If Ktg <> "" Then
                Ktg &= vbCrLf
            End If
            sql = "SELECT AbDate, Period, Delay, Subject, Teacher FROM Absence WHERE AbsenceID=" & AbsID
            Dt = RunSqlAccessR(sql, -10, 0)
            If Dt.Rows.Count > 0 Then
                Ktg += "Ημ.: " & CDate(Dt.Rows(0).Item("AbDate")).ToString("ddd, dd/MM/yyyy") & " - Περ.: " & Dt.Rows(0).Item("Period") &
                    " - Λεπτά: " & Dt.Rows(0).Item("Delay") & " - Μάθημα: " & Dt.Rows(0).Item("Subject") & " - Καθηγητής: " & Dt.Rows(0).Item("Teacher")
            End If
            totalD += Dt.Rows(0).Item("Delay")
        Next
        ' The offence form is filled for this single student's AM.
        kat.LoaddgvStudentsData(AMs)
        kat.txtOffenceName.Text = "Καθυστερεί συστηματικά να μπει στην τάξη"
        kat.txtOffenceDetails.Text = "Ο μαθητής/τρια καθυστερεί συστηματικά να μπει στην τάξη. Η καταγγελία αφορά συνολικά " & AbsenceIds.Count & " καθυστερήσεις και " & totalD & " λεπτά καθυστέρησης που έγιναν όπως φαίνεται πιο κάτω:" & vbCrLf & Ktg
        kat.lblDate.Text = GetDateTimeFromSQLServer.ToString("dddd, dd MMMM yyyy")
        ' is_Dirty and auto are set before SaveKataggelia runs, and OffenceID is read only after
        ' the save.
        kat.is_Dirty = True
        kat.auto = True
        kat.SaveKataggelia()
        Dim OffenceId = kat.OffenceID
        kat.Dispose()

        ' A second Frmoffense opened with the new OffenceID records the punishment against that
        ' offence.
        Dim Tim As New Frmoffense(OffenceId)
        Tim.auto = True
        Tim.LoadDataForPunishment()
        Tim.txtPun_Comments.Text = "Ο μαθητής/τρια καθυστερεί συστηματικά να μπει στην τάξη και τιμωρήθηκε σύμφωνα με τους κανονισμούς λειτουργίας του Σχολείου."
        ' The combo value selects preset punishment settings that are saved without showing the
        ' form. Case 2 opens the form for the user to choose, and any other value saves no
        ' punishment.
        Select Case cmbPunishmentChoices.SelectedValue
            Case 0
                Tim.chklbPunishment.SetItemCheckState(2, CheckState.Checked)
                Tim.SaveTimoria()
            Case 1
                Tim.chklbPunishment.SetItemCheckState(0, CheckState.Checked)
                Tim.cbPun_PerDay.SelectedIndex = 1
                Tim.cbPun_No.SelectedIndex = 0
                Tim.cbPun_SusPar.SelectedIndex = 0
                Tim.SaveTimoria()
            Case 2
                Tim.is_Dirty = True
                Tim.ShowDialog()
            Case 3
                Tim.chklbPunishment.SetItemCheckState(0, CheckState.Checked)
                Tim.cbPun_PerDay.SelectedIndex = 0
                Tim.cbPun_No.SelectedIndex = 7
                Tim.cbPun_SusPar.SelectedIndex = 0
                Tim.SaveTimoria()
            Case 4
                Tim.chklbPunishment.SetItemCheckState(0, CheckState.Checked)
                Tim.cbPun_PerDay.SelectedIndex = 0
                Tim.cbPun_No.SelectedIndex = 3
                Tim.cbPun_SusPar.SelectedIndex = 0
                Tim.SaveTimoria()
        End Select
        Tim.Dispose()
        Dim sql1 As String
        ' One link row per absence; these rows are what the query in CmdAddPunishment_Click
        ' excludes next time.
        For Each AbsID In AbsenceIds
            sql1 = "INSERT INTO Absence_Delay_Punishments (AbsenceID, OffenceID) VALUES (" & AbsID & ", " & OffenceId & ")"
            RunSqlAccessR(sql1, -10, 0)
        Next
        sql = "SELECT * FROM Absence_Delay_Punishments"
        ' The cached link table is reloaded so in-memory checks see the new links.
        Absence_Delay_Punishments_ = RunSqlAccessR(sql, -10, 0)

        ' The student grid and both colourings are rebuilt so the punished cells show their new
        ' state.
        LoaddgvStudents()
        AddColoursToClasses()
        AddColoursToStudents()

        Me.Cursor = Cursors.WaitCursor
        MsgBox("Το Παιδαγωγικό Μέτρο (Π.Μ.) επιβλήθηκε με επιτυχία. Εκκρεμεί η ανάθεση")


    End Sub

End Class
