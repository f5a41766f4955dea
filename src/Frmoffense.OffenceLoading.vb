' Loads one offence, selected by the OffenceID member, into the form: its fields, its suggestion
' checkboxes, and a grid of the students linked to it with the duty teachers of their classes.
' While the grid is built, the matching viewed flag is set for each student whose class duty is
' held by the current TeacherName. Both methods depend on txtOtherStudents holding entries of the
' form "AM Class LastName FirstName" joined by ", ", because each takes the AM as the text before
' the first space. The link handler edits that list in frmSelectStudent and rebuilds the grid
' through LoaddgvStudentsData.
Imports System.Collections.Generic
Partial Public Class Frmoffense
    Inherits System.Windows.Forms.Form

#Region "Declarations"
#End Region

    Private Sub LoadOffence()
        Me.Cursor = Cursors.WaitCursor
        Dim SQL = "SELECT OffenceID, ofTeacherName, ofFiledDate, OffenceName, OffenceDetails" _
        & ", OffenceAdditionalInfo, ofSugestions ,ofSavedTemp, ofDate, ofLocation, ofTime FROM tblOffences WHERE" _
            & " OffenceID=" & OffenceID & ";"
        ' RunSqlAccessR returns an Object that is cast to DataTable here; only row 0 of the result
        ' is read below.
        Dim Offence = CType(RunSqlAccessR(SQL, -10, 0), DataTable)
        ' No row for this OffenceID means there is nothing to show, so the cursor is restored and
        ' the form closes before any control is filled.
        If Offence.Rows.Count = 0 Then
            MessageBox.Show("Παρουσιάστηκε σφάλμα. Παρακαλώ ενημερώστε τον υπεύθυνο διαχείρισης του προγράμματος στο σχολείο.", "Σφάλμα Άνοιγμα καταγγελίας", MessageBoxButtons.OK,
                            MessageBoxIcon.Information, MessageBoxDefaultButton.Button2, MessageBoxOptions.ServiceNotification, False)
            Me.Cursor = Me.DefaultCursor
            Close()
            Exit Sub
        End If
        Dim ofTeacherName = CStr(Offence.Rows(0)("ofTeacherName"))
        lblTeacher.Text = ofTeacherName
        Dim ofFiledDate = CDate(Offence.Rows(0).Item("ofFiledDate"))
        ' Day and month names come from the current culture.
        lblDate.Text = ofFiledDate.ToString("dddd, dd MMMM yyyy")
        Dim OffenceName = CStr(Offence.Rows(0)("OffenceName"))
        txtOffenceName.Text = OffenceName
        Dim OffenceDetails = CStr(Offence.Rows(0).Item("OffenceDetails"))
        txtOffenceDetails.Text = OffenceDetails
        Dim OffenceAdditionalInfo = CStr(Offence.Rows(0).Item("OffenceAdditionalInfo"))
        txtOffenceAdditionalInfo.Text = OffenceAdditionalInfo
        Dim ofSavedTemp = CInt(Offence.Rows(0).Item("ofSavedTemp"))
        Dim ofDate = CStr(Offence.Rows(0).Item("ofDate"))
        dtOfDate.Value = CDate(ofDate)
        Dim ofLocation = CStr(Offence.Rows(0).Item("ofLocation"))
        cbOfLocation.Text = ofLocation
        Dim ofTime = CStr(Offence.Rows(0).Item("ofTime"))
        ' The stored time string is appended to the picker's date, so a time of "10:30" puts 10:30
        ' on the offence day.
        dtOfTime.Value = CDate(dtOfDate.Value.ToString("yyyy/MM/dd") & " " & ofTime)

        ' Suggestions are stored as one ";"-separated string. Any piece that matches no checkbox
        ' caption, including an empty piece from a trailing ";", goes to the "other" fields.
        Dim ofSugestions As String() = Split(CStr(Offence.Rows(0).Item("ofSugestions")), ";")
        For Each sugestion In ofSugestions
            ' Four stored texts are replaced by alternative wordings before being compared with
            ' the checkbox captions.
            Select Case sugestion
                Case "Παρακαλώ όπως επιβληθεί ποινή"
                    sugestion = "Παρακαλώ όπως επιβληθεί αποβολή"
                Case "Παρακαλώ όπως επιβληθεί αυστηρή ποινή"
                    sugestion = "Παρακαλώ όπως επιβληθεί αυστηρό παιδαγωγικό μέτρο"
                Case "Παρακαλώ όπως γίνει παρατήρηση (να μην επιβληθεί ποινή)"
                    sugestion = "Παρακαλώ όπως γίνει παρατήρηση (να μην επιβληθεί αποβολή)"
                Case "Παρακαλώ όπως γίνει αυστηρή παρατήρηση (να μην επιβληθεί ποινή)"
                    sugestion = "Παρακαλώ όπως γίνει αυστηρή παρατήρηση (να μην επιβληθεί αποβολή)"
            End Select

            Dim bChecked As Boolean = False
            ' Despite the loop variable's name, only CheckBox controls in gbSugestions are
            ' compared, and the first caption that equals the text is ticked.
            For Each RadioButton As Control In gbSugestions.Controls
                If TypeOf RadioButton Is CheckBox Then
                    If CType(RadioButton, CheckBox).Text = sugestion Then
                        CType(RadioButton, CheckBox).Checked = True
                        bChecked = True
                        Exit For
                    End If
                End If
            Next
            ' Each unmatched piece overwrites txtOtherSugestion, so only the last unmatched piece
            ' is kept.
            If Not bChecked Then
                chkNotInc.Checked = True
                txtOtherSugestion.Text = sugestion
            End If
        Next

        'Read Data
        SQL = "SELECT tblOffences_StudentsID, of_st_OffenceID, ofStudentID, ofViewedByBD, ofViewedByTec, ofViewedBySEA, ofPun_ContactParents" _
            & ", ofPun_ContactMeans, ofPun_ContactDate, ofPun_ContactTime FROM tblOffences_Students WHERE" _
            & " of_st_OffenceID=" & OffenceID & ";"
        Offence = CType(RunSqlAccessR(SQL, -10, 0), DataTable)

        Dim Names As String() = Nothing
        Dim Arraycounter As Integer = 0

        ' Each linked student is looked up on its own. Students missing from the Students table
        ' are skipped, so Names grows only for found rows.
        For Each Row As DataRow In Offence.Rows
            SQL = "SELECT AM, Class, LastName, FirstName FROM Students WHERE StudentID=" & Row("ofStudentID") & ";"
            Dim CurrentStudent = CType(RunSqlAccessR(SQL, -10, 0), DataTable)
            If CurrentStudent.Rows.Count > 0 Then
                ReDim Preserve Names(Arraycounter)
                ' This order (AM first, then a space) is what the AM extraction further down
                ' relies on.
                Names(Arraycounter) = CurrentStudent.Rows(0).Item("AM") & " " & CurrentStudent.Rows(0).Item("Class") _
                                            & " " & CurrentStudent.Rows(0).Item("LastName") & " " & CurrentStudent.Rows(0).Item("FirstName")
                Arraycounter += 1
            End If
        Next

        txtOtherStudents.Text = Join(Names, ", ")
        Dim txtStudents = txtOtherStudents.Text
        ' With no linked students the form shows its empty state: the link label appears and the
        ' grid is unbound.
        If txtStudents = "" Then
            llblOtherStudents.Visible = True
            txtOtherStudents.Text = ""
            dgvStudents.DataSource = Nothing
        Else
            llblOtherStudents.Visible = False
            txtOtherStudents.Text = txtStudents

            Dim ARRtxt As String() = Split(txtStudents, ", ")
            Dim ARRCounter As Integer = 0
            Dim txtAMs As String() = Nothing
            For Each txttxt In ARRtxt
                ReDim Preserve txtAMs(ARRCounter)
                ' For an entry like "1234 B2 X Y", InStr returns 5 and Left takes 4 characters,
                ' giving "1234".
                txtAMs(ARRCounter) = Strings.Left(txttxt, InStr(txttxt, " ") - 1)
                ARRCounter += 1
            Next

            ' The classes of these students come from the in-memory Students_ table, not from a
            ' new query.
            Dim AllClasses As List(Of Object)
            AllClasses = (From Students In Students_
                          Where txtAMs.Contains(Students.Item("AM"))
                          Select Students.Item("Class")).Distinct().ToList()
            SQL = "SELECT * FROM tblExtraDuties WHERE dtApproved=1;"
            ' Approved extra duties are reloaded into the shared tblExtraDuties_ each time an
            ' offence is opened.
            tblExtraDuties_ = CType(RunSqlAccessR(SQL, -10, 0), DataTable)
            Dim tblDuties = (From ExtraDuty In tblExtraDuties_
                             Where AllClasses.Contains(ExtraDuty.Item("dtClass"))
                             Select New With {.dtClass = ExtraDuty.Item("dtClass"), .dtTeacherName = ExtraDuty.Item("dtTeacherName"),
                                           .dtType = ExtraDuty.Item("dtType")})
            ' The join yields one result per student per duty of that student's class, so a
            ' student can appear once for each duty type.
            Dim ListOfStudents = From Students In Students_
                                 Join Duty In tblDuties On Students.Item("Class") Equals Duty.dtClass
                                 Where txtAMs.Contains(Students.Item("AM"))
                                 Order By Students.Item("Class"), Students.Item("LastName"), Students.Item("FirstName")
                                 Select New With {.StudentID = Students.Item("StudentID"), .Class = Students.Item("Class"), .AM = Students.Item("AM"), .LastName = Students.Item("LastName"),
                                        .FirstName = Students.Item("FirstName"), .dtTeacherName = Duty.dtTeacherName, .dtType = Duty.dtType}
            ' Each result becomes a one-row table whose last column is named by SpDt(dtType).
            Dim dt As DataTable = Nothing
            For Each row In ListOfStudents
                Dim tbl As New DataTable()
                tbl.Columns.Add("StudentID", Type.GetType("System.Int32"))
                tbl.Columns.Add("ΑΜ", Type.GetType("System.String"))
                tbl.Columns.Add("Επίθετο", Type.GetType("System.String"))
                tbl.Columns.Add("Όνομα", Type.GetType("System.String"))
                tbl.Columns.Add("Τμήμα", Type.GetType("System.String"))
                tbl.Columns.Add(SpDt(row.dtType), Type.GetType("System.String"))
                Dim dr As DataRow = tbl.NewRow()
                dr("StudentID") = row.StudentID
                dr("ΑΜ") = row.AM
                dr("Επίθετο") = row.LastName
                dr("Όνομα") = row.FirstName
                dr("Τμήμα") = row.Class
                dr(SpDt(row.dtType)) = row.dtTeacherName
                ' When the current teacher holds this duty, the viewed column for that duty type
                ' is set to 1 for this offence and student; other types change nothing.
                If row.dtTeacherName = TeacherName Then
                    If row.dtType = 3 Then
                        SQL = "UPDATE tblOffences_Students SET ofViewedByBD = " & 1 & " WHERE of_st_OffenceID=" & OffenceID & " AND ofStudentID=" & row.StudentID & ";"
                        RunSqlAccessR(SQL, -10, 0)
                    End If
                    If row.dtType = 2 Then
                        SQL = "UPDATE tblOffences_Students SET ofViewedByTec = " & 1 & " WHERE of_st_OffenceID=" & OffenceID & " AND ofStudentID=" & row.StudentID & ";"
                        RunSqlAccessR(SQL, -10, 0)
                    End If
                    If row.dtType = 5 Then
                        SQL = "UPDATE tblOffences_Students SET ofViewedBySEA = " & 1 & " WHERE of_st_OffenceID=" & OffenceID & " AND ofStudentID=" & row.StudentID & ";"
                        RunSqlAccessR(SQL, -10, 0)
                    End If
                End If
                tbl.Rows.Add(dr)
                ' The first table becomes dt, keyed on StudentID. Later merges on the same
                ' StudentID update that row and add the new duty column, so each student ends with
                ' one row and one column per duty type.
                If IsNothing(dt) Then
                    dt = tbl
                    dt.PrimaryKey = New DataColumn() {dt.Columns("StudentID")}
                Else
                    dt.Merge(tbl)
                End If
            Next


            dgvStudents.DataSource = dt
            ' dt stays Nothing when no student has a matching duty; the grid is then unbound and
            ' there is no column to hide.
            If dt IsNot Nothing Then dgvStudents.Columns("StudentID").Visible = False
            dgvStudents.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCellsExceptHeader
            dgvStudents.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            dgvStudents.AutoResizeColumns()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Lets the user edit the offending students in frmSelectStudent and rebuilds the grid from the
    ''' chosen list.
    ''' </summary>
    Private Sub LlblOtherStudents_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llblOtherStudents.LinkClicked
        Me.Cursor = Cursors.WaitCursor

        Dim frmSelectStudent1 = New frmSelectStudent(Nothing, Nothing)
        ' The current list is passed to the dialog only while it is shown, which is when the link
        ' label is hidden.
        If Not llblOtherStudents.Visible Then frmSelectStudent1.txtOffenders.Text = txtOtherStudents.Text Else frmSelectStudent1.txtOffenders.Text = ""
        frmSelectStudent1.ShowDialog()
        If frmSelectStudent1.DialogResult = DialogResult.OK Then
            Dim txtStudents = frmSelectStudent1.txtOffenders.Text
            If txtStudents <> "" Then
                llblOtherStudents.Visible = False
                txtOtherStudents.Text = txtStudents

                Dim Arr As String() = Nothing
                Dim ARRCounter As Integer = 0

                For Each Student As String In Split(txtStudents, ", ")
                    ReDim Preserve Arr(ARRCounter)
                    ' Same AM extraction as in LoadOffence: the text before the first space of
                    ' each entry.
                    Arr(ARRCounter) = Strings.Left(Student, InStr(Student, " ") - 1)

                    ARRCounter += 1
                Next
                LoaddgvStudentsData(Arr)
            Else
                llblOtherStudents.Visible = True
                txtOtherStudents.Text = ""
                dgvStudents.DataSource = Nothing
            End If
        End If
        ' This runs after any dialog result, so the form returns to its empty state whenever the
        ' grid has no data source.
        If IsNothing(dgvStudents.DataSource) Then
            llblOtherStudents.Visible = True
            txtOtherStudents.Text = ""
            dgvStudents.DataSource = Nothing
        End If
        ' Forms shown with ShowDialog are not disposed on close, so the dialog is released here
        ' after its text has been read.
        frmSelectStudent1.Dispose()
        Me.Cursor = Cursors.Default
    End Sub
End Class
