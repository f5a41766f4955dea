' Records students as cases ("Κρούσμα"), contacts ("Επαφή") or preventive entries, lets saved
' records be reviewed and edited, and lists who is away from school on a chosen day. On the entry
' tab a typed search fills cbStudents, AddContact appends the student to dgvContacts,
' dgvContacts_CellEndEdit derives return dates and flags, and SaveChangesTodgvContacts inserts the
' rows and updates COVID_Test. The review tab is rebuilt by Load_dgvContacts_ViewEdit, gathers
' edited IDs in modifiedRows for btnSaveChanges_Click and opens FrmAddActivity. The list tab is
' built by Load_dgvQuarantine and printed page by page, with the form's Load having read the
' duration settings first.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms

Public Class frmKrousmaEpafi
    ''' <summary>
    ''' Choices for the Σχόλια drop-down columns of both editable grids. The leading empty string is
    ''' the unset choice, which ValidateDataBeforeSaving rejects. dgvContacts_CellEndEdit,
    ''' Load_dgvQuarantine and the printing code compare against the exact texts "Κρούσμα", "Επαφή"
    ''' and "Προληπτικά", so changing an entry here changes their behaviour too.
    ''' </summary>
    Dim txtComboBoxColumnValues() As String = {"", "Κρούσμα", "Επαφή", "Προληπτικά"}
    ''' <summary>
    ''' Defaults in days, kept until frmKrousmaEpafi_Load replaces them from the Settings table; a
    ''' Settings column that is null leaves its default here.
    ''' </summary>
    Dim DateRangeForCovidTest As Integer = 3
    Dim DurationOfRapidTest As Integer = 3
    Dim DurationOfVaccination As Integer = 360
    Dim DurationOfIllness As Integer = 180
    ''' <summary>
    ''' Month counts derived from the day settings. calculatenewsfepassdate adds these, not the day
    ''' values, to the vaccination and recovery dates. The defaults 12 and 6 equal 360 and 180 days
    ''' divided by 30, the same rule the Load handler applies.
    ''' </summary>
    Dim DurationOfVaccination_months As Integer = 12
    Dim DurationOfIllness_months As Integer = 6

    ''' <summary>
    ''' IDs (tblCOVID_KrousmaEpafiID) of review-grid records edited since the last load, without
    ''' repeats. Nothing means no edits. dgvContacts_ViewEdit_CellValueChanged grows it,
    ''' btnSaveChanges_Click writes and clears it, and Load_dgvContacts_ViewEdit resets it after
    ''' every rebind, so only edits made after the latest load are saved.
    ''' </summary>
    Dim modifiedRows() As Integer = Nothing
    ''' <summary>
    ''' Both search boxes share one handler; the sender decides which combo box receives the
    ''' matches.
    ''' </summary>
    Private Sub txtSearchTerm_TextChanged(sender As Object, e As EventArgs) Handles txtSearchTerm.TextChanged,
                                                                                    txtSearchTerm1.TextChanged
        SearchTerm_TextChanged(sender)
    End Sub
    ''' <summary>
    ''' Enter adds the student currently selected in cbStudents through the add button's click path,
    ''' then selects the search text so the next name can be typed straight over it.
    ''' </summary>
    Private Sub txtSearchTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSearchTerm.KeyDown
        If e.KeyValue = Keys.Enter Then
            Call cmdAddContact.PerformClick()
            Call txtSearchTerm.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Runs the word search for the box that raised the event and binds the matches to its combo
    ''' box: txtSearchTerm fills cbStudents for new entries, txtSearchTerm1 fills cbStudents1 for
    ''' filtering the review grid. The table from SearchTermChanged is copied row by row into a
    ''' fresh table with the same two columns before binding.
    ''' </summary>
    Private Sub SearchTerm_TextChanged(sender As Object)
        Dim StudentsCombo As ComboBox = cbStudents
        Dim TermSearch As String = txtSearchTerm.Text
        ' The sender's Name picks the target; any other text box falls back to cbStudents and the
        ' text of txtSearchTerm.
        If CType(sender, TextBox).Name = "txtSearchTerm1" Then
            StudentsCombo = cbStudents1
            TermSearch = txtSearchTerm1.Text
        End If
        Dim CmbSource As DataTable
        Dim DrPup As DataTable
        Dim DrA As DataRow

        CmbSource = SearchTermChanged(TermSearch)

        DrPup = New DataTable
        DrPup.Columns.Add("Όνομα", System.Type.GetType("System.String"))
        DrPup.Columns.Add("ΑΜ", System.Type.GetType("System.Int32"))

        For Each dr As DataRow In CmbSource.Rows
            DrA = DrPup.NewRow
            DrA("Όνομα") = dr("Όνομα")
            DrA("ΑΜ") = dr("ΑΜ")
            DrPup.Rows.Add(DrA)
        Next

        ' DataSource is assigned before ValueMember, so for a moment SelectedValue can be a row
        ' object rather than an AM; cbStudents1_SelectedIndexChanged guards against that with
        ' IsNumeric.
        StudentsCombo.DataSource = DrPup
        StudentsCombo.ValueMember = "ΑΜ"
        StudentsCombo.DisplayMember = "Όνομα"


    End Sub
    ''' <summary>
    ''' Narrows the student list one word at a time: the first non-empty word runs an unrestricted
    ''' query and each later word is matched only among the AMs found by the word before it. A
    ''' numeric word is matched against AM, any other word against Class, LastName or FirstName,
    ''' each as a substring. For example "Α1 Παπ" first finds every student whose class or name
    ''' contains "Α1" and then keeps those of them whose class or name contains "Παπ". Repeated
    ''' spaces produce empty words, which are skipped.
    ''' </summary>
    Private Function SearchTermChanged(TermSearch As String) As DataTable
        Dim words() As String = TermSearch.Split(" "c)
        Dim wrd As String
        Dim FoundAMs As String
        Dim FoundStudents As DataTable = Nothing
        Dim CmbSource2 As DataTable
        Dim SearchSQL As String
        For Each word In words
            If word = "" Then
                Continue For
            End If
            ' Single quotes are doubled so an apostrophe in the typed text stays inside the quoted
            ' SQL literal.
            wrd = Replace(word, "'", "''")
            FoundAMs = ""
            If Not IsNothing(FoundStudents) Then
                ' An earlier word that matched nobody ends the search with an empty result.
                ' Leaving here also keeps the IN-list code below from trimming an empty string,
                ' where Left would be asked for a length of -2.
                If FoundStudents.Rows.Count = 0 Then Exit For
                Dim mRow As DataRow
                For Each mRow In FoundStudents.Rows
                    FoundAMs = FoundAMs & mRow("AM") & ", "
                Next
                ' Builds the IN list from the previous matches: AMs 12 and 40 give "12, 40, ", and
                ' dropping the last two characters and wrapping the rest gives "(12, 40)".
                FoundAMs = "(" + Strings.Left(FoundAMs, FoundAMs.Length - 2) + ")"
            End If
            ' IsNumeric decides the column: a string of digits is searched only in AM, so typing a
            ' number never matches class or name text.
            If IsNumeric(wrd) Then
                If IsNothing(FoundStudents) Then
                    ' Every query excludes the student whose AM equals AM_Kanenas and orders by
                    ' class, surname, first name and AM, so the combo list comes grouped by class.
                    SearchSQL = "SELECT Class, AM, LastName, FirstName FROM Students WHERE AM<>" & AM_Kanenas & " AND AM Like '%" & wrd & "%' ORDER BY Class, LastName, FirstName, AM"
                Else
                    SearchSQL = "SELECT Class, AM, LastName, FirstName FROM Students WHERE AM<>" & AM_Kanenas & " AND AM IN " & FoundAMs & " AND AM Like '%" & wrd & "%' ORDER BY Class, LastName, FirstName, AM"
                End If
            Else
                If IsNothing(FoundStudents) Then
                    SearchSQL = "SELECT Class, AM, LastName, FirstName FROM Students WHERE AM<>" & AM_Kanenas & " AND (CLass Like '%" & wrd & "%' OR LastName Like '%" & wrd & "%' OR FirstName Like '%" & wrd & "%') ORDER BY Class, LastName, FirstName, AM"
                Else
                    SearchSQL = "SELECT Class, AM, LastName, FirstName FROM Students WHERE AM<>" & AM_Kanenas & " AND AM IN " & FoundAMs & " AND (CLass Like '%" & wrd & "%' OR LastName Like '%" & wrd & "%' OR FirstName Like '%" & wrd & "%') ORDER BY Class, LastName, FirstName, AM"
                End If
            End If
            ' The result replaces FoundStudents, so each pass feeds the next pass's IN list and
            ' the last pass is what gets returned.
            FoundStudents = RunSqlAccessR(SearchSQL, -10)
        Next

        CmbSource2 = New DataTable
        CmbSource2.Columns.Add("Όνομα", System.Type.GetType("System.String"))
        CmbSource2.Columns.Add("ΑΜ", System.Type.GetType("System.Int32"))
        ' When every word is empty, FoundStudents stays Nothing and an empty table is returned, which
        ' leaves the combo box empty.
        If Not IsNothing(FoundStudents) Then
            For Each dd As DataRow In FoundStudents.Rows
                Dim dr As DataRow = CmbSource2.NewRow
                ' The shown text joins class, AM, surname and first name, so a typed number can be
                ' checked against the visible AM, while the value column keeps the AM alone for
                ' AddContact.
                dr("Όνομα") = dd("Class") & " " & dd("AM") & " " & dd("LastName") & " " & dd("FirstName")
                dr("ΑΜ") = dd("AM")
                CmbSource2.Rows.Add(dr)
            Next
        End If

        Return CmbSource2
    End Function
    Private Sub cmdAddContact_Click(sender As Object, e As EventArgs) Handles cmdAddContact.Click
        AddContact()
    End Sub

    ''' <summary>
    ''' Adds the student selected in cbStudents as a new row of dgvContacts. The grid's current rows
    ''' are copied into a new DataTable together with the new row and the table is rebound, because
    ''' binding replaces whatever the grid showed. The Σχόλια text column created by binding is then
    ''' swapped for a drop-down column at the same position. Nothing happens when no student is
    ''' selected, and a student already in the grid is refused with a warning.
    ''' </summary>
    Private Sub AddContact()
        If Not IsNothing(cbStudents.SelectedValue) Then
            Dim StudentAM As Integer = cbStudents.SelectedValue
            'check if student has already been added to the datagridview
            For Each drDtGrcontacts As DataGridViewRow In dgvContacts.Rows
                ' Existing rows are matched by AM, so a student can appear only once in an unsaved
                ' batch.
                Dim tmpAM As Integer = drDtGrcontacts.Cells("ΑΜ").Value
                If tmpAM = StudentAM Then
                    MsgBox("Ο μαθητής/τρια έχει προστεθεί ήδη", vbOKOnly, "Προειδοποίηση")
                    Return
                End If
            Next


            Dim t As New DataTable
            Dim SQL As String
            t.Columns.Add("ΑΜ", System.Type.GetType("System.Int32"))
            t.Columns.Add("Επώνυμο", System.Type.GetType("System.String"))
            t.Columns.Add("Όνομα", System.Type.GetType("System.String"))
            t.Columns.Add("Τμήμα", System.Type.GetType("System.String"))
            t.Columns.Add("Σχόλια", System.Type.GetType("System.String"))
            ' These captions double as column names: dgvContacts_CellEndEdit,
            ' ValidateDataBeforeSaving and SaveChangesTodgvContacts find cells by these exact
            ' strings, so renaming one here means renaming it there too.
            t.Columns.Add("Ημ. Διάγνωσης ή Έναρξης Συμπτωμάτων ή Επαφής", System.Type.GetType("System.DateTime"))
            t.Columns.Add("Ημερομηνία γνωστοποίησης στο σχολείο", System.Type.GetType("System.DateTime"))
            t.Columns.Add("Πρώτη ημερομηνία Επιστροφής (Επαφές)", System.Type.GetType("System.DateTime"))
            t.Columns.Add("Δεύτερη ημερομηνία Επιστροφής (Επαφές)", System.Type.GetType("System.DateTime"))
            t.Columns.Add("Πρώτη ημερομηνία Επιστροφής (Κρούσμα)", System.Type.GetType("System.DateTime"))
            t.Columns.Add("Ημερομηνία Επιστροφής (Κρούσμα)", System.Type.GetType("System.DateTime"))
            t.Columns.Add("Τελική Ημερομηνία Επιστροφής", System.Type.GetType("System.DateTime"))
            t.Columns.Add("Δικαίωμα Test to Stay", System.Type.GetType("System.Boolean"))
            t.Columns.Add("Εμβόλιο / Νόσηση", System.Type.GetType("System.Boolean"))

            Dim studentAM_stored As Integer = cbStudents.SelectedValue
            ' Dates left as Nothing hold the default Date in year one. Later code treats any value
            ' before 2000 as not filled, so these defaults mark the return dates as still to be
            ' computed and make an untouched final date fail validation.
            Dim ZeroDate As Date = Nothing
            ' Formatting Now as a day string and converting it back drops the time of day, so the
            ' notification date is today at midnight; the string is read back with the current
            ' culture.
            Dim Date1 As Date = Now.ToString("dd/MM/yyyy")
            Dim Date2 As Date = Now.ToString("dd/MM/yyyy")
            Dim Contacts_FirstReturnDate As Date = Nothing
            Dim Contacts_SecondReturnDate As Date = Nothing
            Dim Illness_FirstReturnDate As Date = Nothing
            Dim Illness_ReturnDate As Date = Nothing
            Dim Final_ReturnDate As Date = Nothing
            Dim Comments As String = ""
            Dim Option_Test2Stay As Boolean = False
            Dim IsFully_Vaccinated As Boolean = False
            ' Copying cell values keeps whatever was entered in earlier rows, including the Σχόλια
            ' drop-down choice, which is bound to the same field through DataPropertyName.
            If (dgvContacts.Rows.Count > 0) Then

                For Each dr As DataGridViewRow In dgvContacts.Rows
                    Dim tmp As DataRow = t.NewRow
                    tmp("ΑΜ") = dr.Cells("ΑΜ").Value
                    tmp("Επώνυμο") = dr.Cells("Επώνυμο").Value
                    tmp("Όνομα") = dr.Cells("Όνομα").Value
                    tmp("Τμήμα") = dr.Cells("Τμήμα").Value
                    tmp("Σχόλια") = dr.Cells("Σχόλια").Value
                    tmp("Ημ. Διάγνωσης ή Έναρξης Συμπτωμάτων ή Επαφής") = dr.Cells("Ημ. Διάγνωσης ή Έναρξης Συμπτωμάτων ή Επαφής").Value
                    tmp("Ημερομηνία γνωστοποίησης στο σχολείο") = dr.Cells("Ημερομηνία γνωστοποίησης στο σχολείο").Value
                    tmp("Πρώτη ημερομηνία Επιστροφής (Επαφές)") = dr.Cells("Πρώτη ημερομηνία Επιστροφής (Επαφές)").Value
                    tmp("Δεύτερη ημερομηνία Επιστροφής (Επαφές)") = dr.Cells("Δεύτερη ημερομηνία Επιστροφής (Επαφές)").Value
                    tmp("Πρώτη ημερομηνία Επιστροφής (Κρούσμα)") = dr.Cells("Πρώτη ημερομηνία Επιστροφής (Κρούσμα)").Value
                    tmp("Ημερομηνία Επιστροφής (Κρούσμα)") = dr.Cells("Ημερομηνία Επιστροφής (Κρούσμα)").Value
                    tmp("Τελική Ημερομηνία Επιστροφής") = dr.Cells("Τελική Ημερομηνία Επιστροφής").Value
                    tmp("Δικαίωμα Test to Stay") = dr.Cells("Δικαίωμα Test to Stay").Value
                    tmp("Εμβόλιο / Νόσηση") = dr.Cells("Εμβόλιο / Νόσηση").Value
                    t.Rows.Add(tmp)
                Next
            End If
            'epomeno command tha valei tin nea grammi...
            SQL = "SELECT StudentID, AM, LastName, FirstName, Class FROM Students WHERE AM=" & studentAM_stored & ""
            ' One row is added per Students record with this AM; it starts with an empty comment,
            ' the year-one dates and both flags False, ready for dgvContacts_CellEndEdit to fill.
            Dim DrpS As DataTable = RunSqlAccessR(SQL, -10)
            For Each dr As DataRow In DrpS.Rows
                Dim tmp As DataRow = t.NewRow
                tmp("ΑΜ") = studentAM_stored
                tmp("Επώνυμο") = dr("LastName")
                tmp("Όνομα") = dr("FirstName")
                tmp("Τμήμα") = dr("Class")
                tmp("Σχόλια") = Comments
                tmp("Ημ. Διάγνωσης ή Έναρξης Συμπτωμάτων ή Επαφής") = ZeroDate
                tmp("Ημερομηνία γνωστοποίησης στο σχολείο") = Date1
                tmp("Πρώτη ημερομηνία Επιστροφής (Επαφές)") = Contacts_FirstReturnDate
                tmp("Δεύτερη ημερομηνία Επιστροφής (Επαφές)") = Contacts_SecondReturnDate
                tmp("Πρώτη ημερομηνία Επιστροφής (Κρούσμα)") = Illness_FirstReturnDate
                tmp("Ημερομηνία Επιστροφής (Κρούσμα)") = Illness_ReturnDate
                tmp("Τελική Ημερομηνία Επιστροφής") = Final_ReturnDate
                tmp("Δικαίωμα Test to Stay") = Option_Test2Stay
                tmp("Εμβόλιο / Νόσηση") = IsFully_Vaccinated
                t.Rows.Add(tmp)
            Next

            ' Rebinding regenerates the bound columns, which is why the Σχόλια drop-down has to be
            ' rebuilt below after every addition.
            dgvContacts.DataSource = t


            'create a datatable for for comboxesEventvalue
            Dim drTst As DataTable = New DataTable
            drTst.Columns.Add("Σχόλια", System.Type.GetType("System.String"))
            Dim t1 As DataRow
            For Each word In txtComboBoxColumnValues
                t1 = drTst.NewRow()
                t1("Σχόλια") = word
                drTst.Rows.Add(t1)
            Next

            ' The index is taken before removal so the drop-down lands where the text column was;
            ' if no Σχόλια column were found the new one would be inserted first.
            Dim colIndex As Integer = 0
            For Each c As DataGridViewColumn In dgvContacts.Columns
                If c.Name = "Σχόλια" Then
                    colIndex = c.Index
                    Exit For
                End If
            Next
            dgvContacts.Columns.Remove("Σχόλια")
            ' The drop-down reads and writes the bound Σχόλια field through DataPropertyName and
            ' lists the values of txtComboBoxColumnValues, so the shown items and the stored text
            ' are the same strings.
            Dim dgvColDropDown As New DataGridViewComboBoxColumn
            With dgvColDropDown
                .DataPropertyName = "Σχόλια"
                .HeaderText = "Σχόλια"
                .Name = "Σχόλια"
                .DataSource = drTst
                .DisplayMember = "Σχόλια"

            End With
            dgvContacts.Columns.Insert(colIndex, dgvColDropDown)
            ' Focus goes back to the search box with its text selected, so the next student can be
            ' searched for at once.
            Call txtSearchTerm.Focus()
            Call txtSearchTerm.SelectAll()
        End If
        Exit Sub

    End Sub
    ''' <summary>
    ''' After the date in the "Ημ. Διάγνωσης ή Έναρξης Συμπτωμάτων ή Επαφής" column is edited, fills
    ''' return dates that are still empty from fixed day offsets, then sets the Test to Stay and
    ''' vaccination flags. Edits in other columns do nothing. Σχόλια must already be chosen for
    ''' dates to be filled; with an empty or "Προληπτικά" comment only the flags are recalculated.
    ''' Dates already later than 2000 are kept, so changing the entered date again does not move
    ''' them.
    ''' </summary>
    Private Sub dgvContacts_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgvContacts.CellEndEdit
        Dim x As Integer = e.ColumnIndex
        Dim y As Integer = e.RowIndex
        ' Day offsets from the entered date; an offset of 0 means that date is not filled, so a
        ' contact's first return date is never set here. For an entered day D a contact gets D+6
        ' as second return and final date, while a case gets D+6 as first return and D+8 as return
        ' and final date.
        Dim DateToAddForContacts_FirstReturnDate As Integer = 0
        Dim DateToAddForContacts_SecondReturnDate As Integer = 6
        Dim DateToAddForIllness_FirstReturnDate As Integer = 6
        Dim DateToAddForIllness_ReturnDate As Integer = 8
        'Πρώτα βλέπουμε αν έδωσαν Ημερομηνία Διάγνωσης ή έναρξης συμπτωμάτων ή Επαφής
        If dgvContacts.CurrentCell.OwningColumn.Name = "Ημ. Διάγνωσης ή Έναρξης Συμπτωμάτων ή Επαφής" Then
            ' The entered date is held as text and turned back into a date with CDate for each
            ' addition below.
            Dim tmpStr As String = dgvContacts.Item("Ημ. Διάγνωσης ή Έναρξης Συμπτωμάτων ή Επαφής", y).Value
            If dgvContacts.Item("Σχόλια", y).Value = "Επαφή" Then
                ' The text "2000/1/1" is compared as a date, so the year-one default written by
                ' AddContact counts as empty.
                If dgvContacts.Item("Πρώτη ημερομηνία Επιστροφής (Επαφές)", y).Value < "2000/1/1" Then
                    If DateToAddForContacts_FirstReturnDate <> 0 Then
                        dgvContacts.Item("Πρώτη ημερομηνία Επιστροφής (Επαφές)", y).Value = CDate(tmpStr).AddDays(DateToAddForContacts_FirstReturnDate)
                    End If
                End If
                If dgvContacts.Item("Δεύτερη ημερομηνία Επιστροφής (Επαφές)", y).Value < "2000/1/1" Then
                    If DateToAddForContacts_SecondReturnDate <> 0 Then
                        dgvContacts.Item("Δεύτερη ημερομηνία Επιστροφής (Επαφές)", y).Value = CDate(tmpStr).AddDays(DateToAddForContacts_SecondReturnDate)
                    End If
                End If
                ' A contact's final return date follows the second contact date, whether just
                ' filled or already present.
                If dgvContacts.Item("Τελική Ημερομηνία Επιστροφής", y).Value < "2000/1/1" Then
                    dgvContacts.Item("Τελική Ημερομηνία Επιστροφής", y).Value = dgvContacts.Item("Δεύτερη ημερομηνία Επιστροφής (Επαφές)", y).Value
                End If
            End If

            If dgvContacts.Item("Σχόλια", y).Value = "Κρούσμα" Then
                ' For cases a null cell also counts as empty; OrElse tests for DBNull first so the
                ' date comparison never receives it.
                If IsDBNull(dgvContacts.Item("Πρώτη ημερομηνία Επιστροφής (Κρούσμα)", y).Value) OrElse dgvContacts.Item("Πρώτη ημερομηνία Επιστροφής (Κρούσμα)", y).Value < "2000/1/1" Then
                    If DateToAddForIllness_FirstReturnDate <> 0 Then
                        dgvContacts.Item("Πρώτη ημερομηνία Επιστροφής (Κρούσμα)", y).Value = CDate(tmpStr).AddDays(DateToAddForIllness_FirstReturnDate)
                    End If
                End If
                If IsDBNull(dgvContacts.Item("Ημερομηνία Επιστροφής (Κρούσμα)", y).Value) OrElse dgvContacts.Item("Ημερομηνία Επιστροφής (Κρούσμα)", y).Value < "2000/1/1" Then
                    If DateToAddForIllness_ReturnDate <> 0 Then
                        dgvContacts.Item("Ημερομηνία Επιστροφής (Κρούσμα)", y).Value = CDate(tmpStr).AddDays(DateToAddForIllness_ReturnDate)
                    End If
                End If
                ' A case's final return date is taken from the case return date, D+8 when that was
                ' just computed.
                If IsDBNull(dgvContacts.Item("Τελική Ημερομηνία Επιστροφής", y).Value) OrElse dgvContacts.Item("Τελική Ημερομηνία Επιστροφής", y).Value < "2000/1/1" Then
                    dgvContacts.Item("Τελική Ημερομηνία Επιστροφής", y).Value = dgvContacts.Item("Ημερομηνία Επιστροφής (Κρούσμα)", y).Value
                End If
            End If

            ' Compares the student's vaccination or recovery expiry with the final return date. An
            ' expiry later than the return marks the student as vaccinated or recovered with no
            ' Test to Stay; otherwise only a contact gets Test to Stay and the vaccination flag is
            ' cleared. Every new edit of the date recomputes both flags.
            Dim DateNewSFEPass As Date = calculatenewsfepassdate(dgvContacts.Item("ΑΜ", y).Value)
            If DateNewSFEPass > dgvContacts.Item("Τελική Ημερομηνία Επιστροφής", y).Value Then
                dgvContacts.Item("Δικαίωμα Test to Stay", y).Value = False
                dgvContacts.Item("Εμβόλιο / Νόσηση", y).Value = True
            Else
                If dgvContacts.Item("Σχόλια", y).Value = "Επαφή" Then
                    dgvContacts.Item("Δικαίωμα Test to Stay", y).Value = True
                Else
                    dgvContacts.Item("Δικαίωμα Test to Stay", y).Value = False
                End If
                dgvContacts.Item("Εμβόλιο / Νόσηση", y).Value = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the latest end of protection for a student from COVID_Test: the second-dose and
    ''' repeat-dose dates each plus DurationOfVaccination_months, and the recovery date plus
    ''' DurationOfIllness_months. A second dose on day V and a recovery on day R give the later of V
    ''' plus 12 months and R plus 6 months. Null columns, and a student without a COVID_Test row,
    ''' are read as the year-one default, which after shifting stays far in the past and loses every
    ''' comparison.
    ''' </summary>
    Private Function calculatenewsfepassdate(AM As Integer) As Date
        Dim ExpireDate As Date = Nothing
        Dim SQL As String = "SELECT StudentAM, IsVaccinated1_Date, IsVaccinated2_Date, IsVaccinatedRepeat_Date, HasRecovered_Date FROM COVID_Test WHERE StudentAM=" & AM

        Dim drTmp As DataTable = RunSqlAccessR(SQL, -10)

        Dim IsVaccinated1_Date As Date = Nothing
        Dim IsVaccinated2_Date As Date = Nothing
        Dim IsVaccinatedRepeat_Date As Date = Nothing
        Dim HasRecovered_Date As Date = Nothing

        If drTmp.Rows.Count > 0 Then
            ' Only the first COVID_Test row for the student is read.
            IsVaccinated1_Date = If(IsDBNull(drTmp.Rows(0)("IsVaccinated1_Date")) = True, Nothing, drTmp.Rows(0)("IsVaccinated1_Date"))
            IsVaccinated2_Date = If(IsDBNull(drTmp.Rows(0)("IsVaccinated2_Date")) = True, Nothing, drTmp.Rows(0)("IsVaccinated2_Date"))
            IsVaccinatedRepeat_Date = If(IsDBNull(drTmp.Rows(0)("IsVaccinatedRepeat_Date")) = True, Nothing, drTmp.Rows(0)("IsVaccinatedRepeat_Date"))
            HasRecovered_Date = If(IsDBNull(drTmp.Rows(0)("HasRecovered_Date")) = True, Nothing, drTmp.Rows(0)("HasRecovered_Date"))

        End If

        ' Each shifted date replaces the current result only when it is later, so the latest of
        ' the three shifted dates is what the caller receives.
        If Not IsNothing(IsVaccinated2_Date) Then
            IsVaccinated2_Date = IsVaccinated2_Date.AddMonths(DurationOfVaccination_months)
            ExpireDate = IsVaccinated2_Date
        End If

        If Not IsNothing(IsVaccinatedRepeat_Date) Then
            IsVaccinatedRepeat_Date = IsVaccinatedRepeat_Date.AddMonths(DurationOfVaccination_months)
            If IsNothing(ExpireDate) Or ExpireDate < IsVaccinatedRepeat_Date Then
                ExpireDate = IsVaccinatedRepeat_Date
            End If
        End If

        If Not IsNothing(HasRecovered_Date) Then
            HasRecovered_Date = HasRecovered_Date.AddMonths(DurationOfIllness_months)
            If IsNothing(ExpireDate) Or ExpireDate < HasRecovered_Date Then
                ExpireDate = HasRecovered_Date
            End If
        End If

        Return ExpireDate
    End Function

    ''' <summary>
    ''' Prepares the form before it is shown: deletes COVID_Test rows whose student no longer exists
    ''' in Students, loads the duration settings, and removes the entry and review tabs for users
    ''' without the rights checked below, leaving them on the list tab.
    ''' </summary>
    Private Sub frmKrousmaEpafi_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'FIXING COVID TEST DATES
        Dim SQL As String = "DELETE FROM COVID_Test WHERE StudentAM NOT IN (SELECT AM FROM Students)"
        RunSqlAccessR(SQL, -10)

        SQL = "SELECT [DateRangeForCovidTest],[DurationOfRapidTest],[DurationOfVaccination],[DurationOfIllness]" _
            & "FROM [Settings]"
        Dim Settings_s As DataTable = RunSqlAccessR(SQL, -10)

        ' Only the first Settings row is used; an empty Settings table leaves every default in
        ' place.
        If Settings_s.Rows.Count > 0 Then
            If Not IsDBNull(Settings_s.Rows(0)("DateRangeForCovidTest")) Then DateRangeForCovidTest = CInt(Settings_s.Rows(0)("DateRangeForCovidTest"))
            If Not IsDBNull(Settings_s.Rows(0)("DurationOfRapidTest")) Then DurationOfRapidTest = CInt(Settings_s.Rows(0)("DurationOfRapidTest"))
            If Not IsDBNull(Settings_s.Rows(0)("DurationOfVaccination")) Then
                DurationOfVaccination = CInt(Settings_s.Rows(0)("DurationOfVaccination"))
                ' Months come from days divided by 30 converted with CType, which rounds halves to
                ' even: 360 days give 12 months, 45 days give 2 (1.5 rounds up) and 75 days give 2
                ' (2.5 rounds down).
                DurationOfVaccination_months = CType(DurationOfVaccination / 30, Integer)
            End If
            If Not IsDBNull(Settings_s.Rows(0)("DurationOfIllness")) Then
                DurationOfIllness = CInt(Settings_s.Rows(0)("DurationOfIllness"))
                DurationOfIllness_months = CType(DurationOfIllness / 30, Integer)
            End If
        Else
            'Δεν έχουν οριστεί ρυθμίσεις για τα κρούσματα
        End If

        'Απαγόρευση διαγραφής Μαθητή
        SQL = "SELECT * FROM tblExtraDuties WHERE dtApproved = 1 And dtTeacherName='" & Replace(TeacherName, "'", "''") & "';"
        Dim DrpTeacherDuties As DataTable = RunSqlAccessR(SQL, -10)        'Αν ο τρέχων χρήστης είναι διαχειριστής ή βοηθός διαχειριστή τότε επιτρέπεται.
        Dim VallowUserEditDeleteDelStudent As Boolean = False
        ' Access is granted when the current teacher holds an approved duty of type 15 or 2, or
        ' when UserPrivilages() returns 0.
        If DrpTeacherDuties.Rows.Count > 0 Then
            Dim uDuties = (From dt In DrpTeacherDuties Select dt("dtType")).Distinct
            If uDuties.Contains(15) Or uDuties.Contains(2) Then VallowUserEditDeleteDelStudent = True
        End If
        Dim TabCtrlArr() = {"TabPage1", "TabPage2"}

        ' The VisibleChanged handler is detached while tabs are switched and removed, so these
        ' changes do not trigger Load_dgvContacts_ViewEdit; it is attached again afterwards for
        ' normal use.
        RemoveHandler TabPage2.VisibleChanged, AddressOf TabPage2_VisibleChanged

        If Not (VallowUserEditDeleteDelStudent Or UserPrivilages() = 0) Then
            TabControl1.SelectedTab = TabPage3
            ' The page collection is copied with ToList before looping, since removing pages from
            ' the collection being enumerated would break the loop.
            For Each ct As Windows.Forms.TabPage In TabControl1.TabPages.Cast(Of Windows.Forms.TabPage).ToList()
                If TabCtrlArr.Contains(ct.Name) Then Call TabControl1.TabPages.Remove(ct)
            Next
        End If
        AddHandler TabPage2.VisibleChanged, AddressOf TabPage2_VisibleChanged

    End Sub

    ''' <summary>
    ''' Removes only the highlighted row of the entry grid; rows there have not been written to the
    ''' database yet.
    ''' </summary>
    Private Sub cmdDeleteSelectedContact_Click(sender As Object, e As EventArgs) Handles cmdDeleteSelectedContact.Click
        If Not IsNothing(dgvContacts.CurrentRow) Then
            dgvContacts.Rows.Remove(dgvContacts.CurrentRow)
        End If

    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Call SaveChangesTodgvContacts()

    End Sub

    ''' <summary>
    ''' Writes every row of dgvContacts to tblCOVID_KrousmaEpafi as a new record owned by the
    ''' current teacher, updates each student's COVID_Test recovery date through
    ''' updateTableCOVID_Test, then calls FrmGeneralSettings.UpdateCovidDates once and clears the
    ''' grid. Nothing is written when ValidateDataBeforeSaving fails. Empty date cells are sent as
    ''' the year-one default formatted yyyy/MM/dd.
    ''' </summary>
    Private Sub SaveChangesTodgvContacts()

        Me.Cursor = Cursors.WaitCursor
        Dim SQL As String

        If ValidateDataBeforeSaving() Then

            For Each drv As DataGridViewRow In dgvContacts.Rows
                Dim StudentAM As String = drv.Cells("ΑΜ").Value
                ' DBNull cells become the default Date rather than null, so every date column of
                ' the INSERT always gets a value.
                Dim ZeroDate As Date = If(IsDBNull(drv.Cells("Ημ. Διάγνωσης ή Έναρξης Συμπτωμάτων ή Επαφής").Value) = True, Nothing, drv.Cells("Ημ. Διάγνωσης ή Έναρξης Συμπτωμάτων ή Επαφής").Value)
                Dim LearnDate As Date = If(IsDBNull(drv.Cells("Ημερομηνία γνωστοποίησης στο σχολείο").Value) = True, Nothing, drv.Cells("Ημερομηνία γνωστοποίησης στο σχολείο").Value)
                Dim Contacts_FirstReturnDate As Date = If(IsDBNull(drv.Cells("Πρώτη ημερομηνία Επιστροφής (Επαφές)").Value) = True, Nothing, drv.Cells("Πρώτη ημερομηνία Επιστροφής (Επαφές)").Value)
                Dim Contacts_SecondReturnDate As Date = If(IsDBNull(drv.Cells("Δεύτερη ημερομηνία Επιστροφής (Επαφές)").Value) = True, Nothing, drv.Cells("Δεύτερη ημερομηνία Επιστροφής (Επαφές)").Value)
                Dim Illness_FirstReturnDate As Date = If(IsDBNull(drv.Cells("Πρώτη ημερομηνία Επιστροφής (Κρούσμα)").Value) = True, Nothing, drv.Cells("Πρώτη ημερομηνία Επιστροφής (Κρούσμα)").Value)
                Dim Illness_ReturnDate As Date = If(IsDBNull(drv.Cells("Ημερομηνία Επιστροφής (Κρούσμα)").Value) = True, Nothing, drv.Cells("Ημερομηνία Επιστροφής (Κρούσμα)").Value)
                Dim Final_ReturnDate As Date = If(IsDBNull(drv.Cells("Τελική Ημερομηνία Επιστροφής").Value) = True, Nothing, drv.Cells("Τελική Ημερομηνία Επιστροφής").Value)
                Dim Comments As String = drv.Cells("Σχόλια").Value
                ' Converting a Boolean cell to Integer gives -1 for True and 0 for False, and that
                ' number is placed in the statement as is.
                Dim Option_Test2Stay As Integer = drv.Cells("Δικαίωμα Test to Stay").Value
                Dim IsFully_Vaccinated As Integer = drv.Cells("Εμβόλιο / Νόσηση").Value
                SQL = "INSERT INTO tblCOVID_KrousmaEpafi (StudentAM, ZeroDate, LearnDate, Contacts_FirstReturnDate, Contacts_SecondReturnDate, Illness_FirstReturnDate, Illness_ReturnDate, Final_ReturnDate, Comments, Option_Test2Stay, IsFully_Vaccinated, ownerTeacher) VALUES (" & StudentAM & ", '" & ZeroDate.ToString("yyyy/MM/dd") & "', '" & LearnDate.ToString("yyyy/MM/dd") & "', '" & Contacts_FirstReturnDate.ToString("yyyy/MM/dd") & "', '" & Contacts_SecondReturnDate.ToString("yyyy/MM/dd") & "', '" & Illness_FirstReturnDate.ToString("yyyy/MM/dd") & "', '" & Illness_ReturnDate.ToString("yyyy/MM/dd") & "', '" & Final_ReturnDate.ToString("yyyy/MM/dd") & "', '" & Replace(Comments, "'", "''") & "', " & Option_Test2Stay & ", " & IsFully_Vaccinated & ", '" & Replace(TeacherName, "'", "''") & "')"
                RunSqlAccessR(SQL, -10)

                ' Runs after each row's insert so a "Κρούσμα" also stores its diagnosis date as
                ' the student's recovery date, which calculatenewsfepassdate reads for later
                ' entries.
                updateTableCOVID_Test(StudentAM, ZeroDate, Comments)

            Next

            ' Called once, after every row and recovery date has been written.
            FrmGeneralSettings.UpdateCovidDates(True)
            ' Unbinding empties the entry grid, so another click on Save finds no rows and inserts
            ' nothing again.
            dgvContacts.DataSource = Nothing
            MsgBox("Η αποθήκευση ολοκληρώθηκε με επιτυχία", vbOKOnly, "Αποθήκευση")

        End If
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Keeps the recovery date in COVID_Test in step with a record's classification. For "Κρούσμα"
    ''' the date is set to ZeroDate when it is null or different, along with the current teacher and
    ''' the server time; otherwise it is set to null only when deleteZeroDate is True, which
    ''' btnSaveChanges_Click passes when a saved case is changed to something else. Only UPDATE
    ''' statements run, so a student without a COVID_Test row is never given one.
    ''' </summary>
    Private Sub updateTableCOVID_Test(StudentAM As String, ZeroDate As Date, Comments As String, Optional deleteZeroDate As Boolean = False)

        Me.Cursor = Cursors.WaitCursor
        Dim SQL As String
        Dim drtmp As DataTable
        If Comments = "Κρούσμα" Then
            SQL = "SELECT HasRecovered_Date FROM COVID_Test WHERE StudentAM=" & StudentAM
            drtmp = RunSqlAccessR(SQL, -10)
            If drtmp.Rows.Count > 0 Then
                ' OrElse keeps a null stored date from being compared with ZeroDate; an equal date
                ' skips the write, so the teacher name and registration time stay as they were.
                If IsDBNull(drtmp.Rows(0)("HasRecovered_Date")) OrElse (drtmp.Rows(0)("HasRecovered_Date") <> ZeroDate) Then
                    SQL = "UPDATE COVID_Test SET HasRecovered_Date ='" & ZeroDate.ToString("yyyy/MM/dd") & "', ct_TeacherName = '" & Replace(TeacherName, "'", "''") & "', ct_RegDate = GETDATE() " _
                        & " WHERE StudentAM=" & StudentAM
                    RunSqlAccessR(SQL, -10)
                End If
            End If
        Else
            If deleteZeroDate Then
                SQL = "UPDATE COVID_Test SET HasRecovered_Date =null, ct_TeacherName = '" & Replace(TeacherName, "'", "''") & "', ct_RegDate = GETDATE()  WHERE StudentAM=" & StudentAM
                RunSqlAccessR(SQL, -10)
            End If
        End If

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Checks every row before anything is written: a final return date before 2000, which includes
    ''' the year-one default from AddContact, or the empty comment choice stops the save with a
    ''' message naming both columns. The first failing row ends the check.
    ''' </summary>
    Private Function ValidateDataBeforeSaving() As Boolean
        For Each dgdr As DataGridViewRow In dgvContacts.Rows
            Dim Final_ReturnDate As Date = dgdr.Cells("Τελική Ημερομηνία Επιστροφής").Value
            Dim Comments As String = dgdr.Cells("Σχόλια").Value
            If Final_ReturnDate < CDate("2000/1/1") Or Comments = "" Then
                MsgBox("Οι στήλες 'Τελική Ημερομηνία Επιστροφής' και 'Σχόλια' δεν μπορούν να είναι κενές. Παρακαλώ συμπληρώστε τις απαραίτητες πληροφορίες." + vbNewLine _
                       + "Η αποθήκευση δεν μπορεί να συνεχίσει.", vbOKOnly, "Αδύνατη αποθήκευση")
                Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Showing the review tab reloads its grid, so records saved on the entry tab appear as soon as
    ''' the user switches over.
    ''' </summary>
    Private Sub TabPage2_VisibleChanged(sender As Object, e As EventArgs) Handles TabPage2.VisibleChanged
        If TabPage2.Visible Then
            Call Load_dgvContacts_ViewEdit()
        End If
    End Sub

    ''' <summary>
    ''' Deletes the records behind the selected cells after confirmation. Several selected cells in
    ''' one row yield a single ID, since IDs are collected without repeats. Records that already
    ''' have an activity ID are kept and produce one warning after the grid is reloaded.
    ''' </summary>
    Private Sub btnDeleteViewEdit_Click(sender As Object, e As EventArgs) Handles btnDeleteViewEdit.Click

        If Not IsNothing(dgvContacts_ViewEdit.CurrentRow) Then
            Dim tmpVar As MsgBoxResult = MsgBox("Σίγουρα θέλετε να διαγράψετε τις επιλεγμένες καταχωρήσεις;", vbYesNo, "Επιβεβαίωση")
            If tmpVar = vbYes Then

                Dim CurrentWorkingRecords() As Integer = Nothing
                'get unique records
                Dim warning As Boolean = False
                For Each dc As DataGridViewCell In dgvContacts_ViewEdit.SelectedCells
                    Dim dgRow As DataGridViewRow = dc.OwningRow

                    If IsDBNull(dgRow.Cells("ID Δραστηριότητας").Value) Then
                        If IsNothing(CurrentWorkingRecords) Then
                            ReDim CurrentWorkingRecords(0)
                            CurrentWorkingRecords(0) = dgRow.Cells("tblCOVID_KrousmaEpafiID").Value
                        Else
                            If Not CurrentWorkingRecords.Contains(dgRow.Cells("tblCOVID_KrousmaEpafiID").Value) Then
                                ' ReDim Preserve grows the array by one slot and the new ID goes
                                ' into that last slot.
                                ReDim Preserve CurrentWorkingRecords(CurrentWorkingRecords.Length)
                                CurrentWorkingRecords(CurrentWorkingRecords.Length - 1) = dgRow.Cells("tblCOVID_KrousmaEpafiID").Value
                            End If
                        End If
                    Else
                        warning = True
                    End If
                Next
                'Delete records
                If Not IsNothing(CurrentWorkingRecords) Then
                    For Each v As Integer In CurrentWorkingRecords
                        Dim SQL As String = "DELETE FROM tblCOVID_KrousmaEpafi WHERE tblCOVID_KrousmaEpafiID=" & v
                        RunSqlAccessR(SQL, -10)
                    Next
                End If
                ' The reload runs even when nothing was deleted, and it also discards pending
                ' edits held in modifiedRows.
                Call Load_dgvContacts_ViewEdit()
                If warning Then
                    MsgBox("Έχει ήδη δημιουργηθεί δραστηριότητα για κάποιες καταχωρήσεις και δεν μπορούν να διαγραφούν.", vbOKOnly, "Αδύνατη διαγραφή")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the review grid from tblCOVID_KrousmaEpafi joined to Students. Links to activities
    ''' that no longer exist are cleared first; then the columns are dropped, a query is chosen from
    ''' the date filter, the student filter and the user's duties, and the result is copied into a
    ''' table with Greek captions. Σχόλια becomes a drop-down, two button columns are added, and
    ''' only the columns in colReadonlyArray stay editable.
    ''' </summary>
    Private Sub Load_dgvContacts_ViewEdit()
        Me.Cursor = Cursors.WaitCursor
        'FIXING ActivityID
        Dim SQL As String = "UPDATE tblCOVID_KrousmaEpafi SET ActivityDate = null, ActivityID = null WHERE [ActivityID] NOT IN (SELECT [ActivityID] FROM [Activities])"
        RunSqlAccessR(SQL, -10)
        RunSqlAccessR(SQL, -10)

        ' Columns are removed explicitly, including the drop-down and button columns added by hand
        ' below, before a new table is bound.
        dgvContacts_ViewEdit.DataSource = Nothing
        While dgvContacts_ViewEdit.Columns.Count > 0
            dgvContacts_ViewEdit.Columns.RemoveAt(0)
        End While


        Dim sortBy1 As String = ""
        ' On first use no sort order is chosen; setting index 0 raises
        ' dgvContacts_ViewEditSortBy_SelectedIndexChanged, which calls this method again and takes
        ' the else branch, so that nested call builds the grid.
        If dgvContacts_ViewEditSortBy.SelectedIndex = -1 Then
            dgvContacts_ViewEditSortBy.SelectedIndex = 0
        Else
            ' The sort text picks the ORDER BY clause; any unknown text falls back to newest
            ' notification date first.
            Select Case dgvContacts_ViewEditSortBy.Text
                Case "Ημερομηνία γνωστοποίησης στο σχολείο"
                    sortBy1 = "ORDER BY LearnDate DESC, Class, LastName, FirstName"
                Case "Τμήμα- Επώνυμο - Όνομα"
                    sortBy1 = "ORDER BY Class, LastName, FirstName, LearnDate DESC"
                Case Else
                    sortBy1 = "ORDER BY LearnDate DESC, Class, LastName, FirstName"
            End Select


            SQL = "SELECT * FROM tblExtraDuties WHERE dtApproved = 1 And dtTeacherName='" & Replace(TeacherName, "'", "''") & "';"
            Dim DrpTeacherDuties As DataTable = RunSqlAccessR(SQL, -10)
            'Αν ο τρέχων χρήστης είναι διαχειριστής ή βοηθός διαχειριστή τότε επιτρέπεται.
            Dim CanTeacherViewAnotherTeacher As Boolean = False
            If DrpTeacherDuties.Rows.Count > 0 Then
                Dim uDuties = (From dt In DrpTeacherDuties Select dt("dtType")).Distinct
                ' UserPrivilages() is tested directly as a condition here, while
                ' frmKrousmaEpafi_Load compares it with 0; the flag is set only for a teacher with
                ' duty type 2 and without duty type 1.
                If UserPrivilages() Then
                    If Not IsNothing(uDuties) Then
                        If uDuties.Contains(2) And Not uDuties.Contains(1) Then CanTeacherViewAnotherTeacher = True
                    End If
                End If
            End If
            ' Each branch pairs a query with and without the student filter. The date filter keeps
            ' records notified on DateTimePicker1's day, the student filter keeps the AM chosen in
            ' cbStudents1, and when CanTeacherViewAnotherTeacher is True an ownerTeacher condition
            ' keeps only the current teacher's records; with it False, records of every teacher
            ' are listed.
            If chkViewByDate.Checked Then
                If Not CanTeacherViewAnotherTeacher Then
                    If chkFilterByStudent.Checked Then
                        SQL = "SELECT tblCOVID_KrousmaEpafiID, StudentAM, LastName, FirstName, Class, ZeroDate, LearnDate, ActivityDate, ActivityID, Contacts_FirstReturnDate, Contacts_SecondReturnDate, Illness_FirstReturnDate, Illness_ReturnDate, Final_ReturnDate, Comments, Option_Test2Stay, IsFully_Vaccinated, ownerTeacher FROM tblCOVID_KrousmaEpafi JOIN Students ON tblCOVID_KrousmaEpafi.StudentAM=Students.AM" _
                             & " WHERE LearnDate='" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "' AND StudentAM ='" & cbStudents1.SelectedValue & "' " & sortBy1
                    Else
                        SQL = "SELECT tblCOVID_KrousmaEpafiID, StudentAM, LastName, FirstName, Class, ZeroDate, LearnDate, ActivityDate, ActivityID, Contacts_FirstReturnDate, Contacts_SecondReturnDate, Illness_FirstReturnDate, Illness_ReturnDate, Final_ReturnDate, Comments, Option_Test2Stay, IsFully_Vaccinated, ownerTeacher FROM tblCOVID_KrousmaEpafi JOIN Students ON tblCOVID_KrousmaEpafi.StudentAM=Students.AM" _
                             & " WHERE LearnDate='" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "' " & sortBy1
                    End If
                Else
                    If chkFilterByStudent.Checked Then
                        SQL = "SELECT tblCOVID_KrousmaEpafiID, StudentAM, LastName, FirstName, Class, ZeroDate, LearnDate, ActivityDate, ActivityID, Contacts_FirstReturnDate, Contacts_SecondReturnDate, Illness_FirstReturnDate, Illness_ReturnDate, Final_ReturnDate, Comments, Option_Test2Stay, IsFully_Vaccinated, ownerTeacher FROM tblCOVID_KrousmaEpafi JOIN Students ON tblCOVID_KrousmaEpafi.StudentAM=Students.AM" _
                             & " WHERE ownerTeacher='" & Replace(TeacherName, "'", "''") & "' AND LearnDate='" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "' AND StudentAM ='" & cbStudents1.SelectedValue & "' " & sortBy1
                    Else
                        SQL = "SELECT tblCOVID_KrousmaEpafiID, StudentAM, LastName, FirstName, Class, ZeroDate, LearnDate, ActivityDate, ActivityID, Contacts_FirstReturnDate, Contacts_SecondReturnDate, Illness_FirstReturnDate, Illness_ReturnDate, Final_ReturnDate, Comments, Option_Test2Stay, IsFully_Vaccinated, ownerTeacher FROM tblCOVID_KrousmaEpafi JOIN Students ON tblCOVID_KrousmaEpafi.StudentAM=Students.AM" _
                             & " WHERE ownerTeacher='" & Replace(TeacherName, "'", "''") & "' AND LearnDate='" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "' " & sortBy1
                    End If
                End If
            Else
                If Not CanTeacherViewAnotherTeacher Then
                    If chkFilterByStudent.Checked Then
                        SQL = "SELECT tblCOVID_KrousmaEpafiID, StudentAM, LastName, FirstName, Class, ZeroDate, LearnDate, ActivityDate, ActivityID, Contacts_FirstReturnDate, Contacts_SecondReturnDate, Illness_FirstReturnDate, Illness_ReturnDate, Final_ReturnDate, Comments, Option_Test2Stay, IsFully_Vaccinated, ownerTeacher FROM tblCOVID_KrousmaEpafi JOIN Students ON tblCOVID_KrousmaEpafi.StudentAM=Students.AM" _
                             & " WHERE StudentAM ='" & cbStudents1.SelectedValue & "' " & sortBy1
                    Else
                        SQL = "SELECT tblCOVID_KrousmaEpafiID, StudentAM, LastName, FirstName, Class, ZeroDate, LearnDate, ActivityDate, ActivityID, Contacts_FirstReturnDate, Contacts_SecondReturnDate, Illness_FirstReturnDate, Illness_ReturnDate, Final_ReturnDate, Comments, Option_Test2Stay, IsFully_Vaccinated, ownerTeacher FROM tblCOVID_KrousmaEpafi JOIN Students ON tblCOVID_KrousmaEpafi.StudentAM=Students.AM " & sortBy1
                    End If
                Else
                    If chkFilterByStudent.Checked Then
                        SQL = "SELECT tblCOVID_KrousmaEpafiID, StudentAM, LastName, FirstName, Class, ZeroDate, LearnDate, ActivityDate, ActivityID, Contacts_FirstReturnDate, Contacts_SecondReturnDate, Illness_FirstReturnDate, Illness_ReturnDate, Final_ReturnDate, Comments, Option_Test2Stay, IsFully_Vaccinated, ownerTeacher FROM tblCOVID_KrousmaEpafi JOIN Students ON tblCOVID_KrousmaEpafi.StudentAM=Students.AM" _
                             & " WHERE ownerTeacher='" & Replace(TeacherName, "'", "''") & "' AND StudentAM ='" & cbStudents1.SelectedValue & "' " & sortBy1
                    Else
                        SQL = "SELECT tblCOVID_KrousmaEpafiID, StudentAM, LastName, FirstName, Class, ZeroDate, LearnDate, ActivityDate, ActivityID, Contacts_FirstReturnDate, Contacts_SecondReturnDate, Illness_FirstReturnDate, Illness_ReturnDate, Final_ReturnDate, Comments, Option_Test2Stay, IsFully_Vaccinated, ownerTeacher FROM tblCOVID_KrousmaEpafi JOIN Students ON tblCOVID_KrousmaEpafi.StudentAM=Students.AM" _
                             & " WHERE ownerTeacher='" & Replace(TeacherName, "'", "''") & "' " & sortBy1
                    End If
                End If
            End If

            Dim mtmp As DataTable = RunSqlAccessR(SQL, -10)

            ' The review table keeps tblCOVID_KrousmaEpafiID, hidden later, so edits, deletions
            ' and activity links can find the database record of each row.
            Dim tbl As New DataTable
            tbl.Columns.Add("tblCOVID_KrousmaEpafiID", System.Type.GetType("System.Int32"))
            tbl.Columns.Add("ΑΜ", System.Type.GetType("System.Int32"))
            tbl.Columns.Add("Επώνυμο", System.Type.GetType("System.String"))
            tbl.Columns.Add("Όνομα", System.Type.GetType("System.String"))
            tbl.Columns.Add("Τμήμα", System.Type.GetType("System.String"))
            tbl.Columns.Add("Σχόλια", System.Type.GetType("System.String"))
            tbl.Columns.Add("Ημ. Διάγνωσης ή Έναρξης Συμπτωμάτων ή Επαφής", System.Type.GetType("System.DateTime"))
            tbl.Columns.Add("Ημερομηνία γνωστοποίησης στο σχολείο", System.Type.GetType("System.DateTime"))
            tbl.Columns.Add("Ημ. Καταχώρησης δραστηριότητας", System.Type.GetType("System.DateTime"))
            tbl.Columns.Add("ID Δραστηριότητας", System.Type.GetType("System.Int32"))
            tbl.Columns.Add("Πρώτη ημερομηνία Επιστροφής (Επαφές)", System.Type.GetType("System.DateTime"))
            tbl.Columns.Add("Δεύτερη ημερομηνία Επιστροφής (Επαφές)", System.Type.GetType("System.DateTime"))
            tbl.Columns.Add("Πρώτη ημερομηνία Επιστροφής (Κρούσμα)", System.Type.GetType("System.DateTime"))
            tbl.Columns.Add("Ημερομηνία Επιστροφής (Κρούσμα)", System.Type.GetType("System.DateTime"))
            tbl.Columns.Add("Τελική Ημερομηνία Επιστροφής", System.Type.GetType("System.DateTime"))
            tbl.Columns.Add("Δικαίωμα Test to Stay", System.Type.GetType("System.Boolean"))
            tbl.Columns.Add("Εμβόλιο / Νόσηση", System.Type.GetType("System.Boolean"))
            tbl.Columns.Add("Καταχωρήθηκε από", System.Type.GetType("System.String"))

            For Each drr As DataRow In mtmp.Rows
                Dim tmp As DataRow = tbl.NewRow
                tmp("tblCOVID_KrousmaEpafiID") = drr("tblCOVID_KrousmaEpafiID")
                tmp("ΑΜ") = drr("StudentAM")
                tmp("Επώνυμο") = drr("LastName")
                tmp("Όνομα") = drr("FirstName")
                tmp("Τμήμα") = drr("Class")
                tmp("Σχόλια") = drr("Comments")
                tmp("Ημ. Διάγνωσης ή Έναρξης Συμπτωμάτων ή Επαφής") = drr("ZeroDate")
                tmp("Ημερομηνία γνωστοποίησης στο σχολείο") = drr("LearnDate")
                tmp("Ημ. Καταχώρησης δραστηριότητας") = drr("ActivityDate")
                tmp("ID Δραστηριότητας") = drr("ActivityID")
                tmp("Πρώτη ημερομηνία Επιστροφής (Επαφές)") = drr("Contacts_FirstReturnDate")
                tmp("Δεύτερη ημερομηνία Επιστροφής (Επαφές)") = drr("Contacts_SecondReturnDate")
                tmp("Πρώτη ημερομηνία Επιστροφής (Κρούσμα)") = drr("Illness_FirstReturnDate")
                tmp("Ημερομηνία Επιστροφής (Κρούσμα)") = drr("Illness_ReturnDate")
                tmp("Τελική Ημερομηνία Επιστροφής") = drr("Final_ReturnDate")
                tmp("Δικαίωμα Test to Stay") = drr("Option_Test2Stay")
                tmp("Εμβόλιο / Νόσηση") = drr("IsFully_Vaccinated")
                tmp("Καταχωρήθηκε από") = drr("ownerTeacher")

                tbl.Rows.Add(tmp)
            Next

            dgvContacts_ViewEdit.DataSource = tbl

            Dim TmpDtsrc As DataTable = New DataTable
            TmpDtsrc.Columns.Add("Σχόλια", System.Type.GetType("System.String"))
            Dim Tmp1 As DataRow
            For Each word In txtComboBoxColumnValues
                Tmp1 = TmpDtsrc.NewRow()
                Tmp1("Σχόλια") = word
                TmpDtsrc.Rows.Add(Tmp1)
            Next

            ' As in AddContact, the bound Σχόλια column is replaced in place by a drop-down bound
            ' to the same field.
            Dim ColId As Integer = 0
            For Each c As DataGridViewColumn In dgvContacts_ViewEdit.Columns
                If c.Name = "Σχόλια" Then
                    ColId = c.Index
                    Exit For
                End If
            Next
            dgvContacts_ViewEdit.Columns.Remove("Σχόλια")
            Dim dgvColDropDownA As New DataGridViewComboBoxColumn
            With dgvColDropDownA
                .DataPropertyName = "Σχόλια"
                .HeaderText = "Σχόλια"
                .Name = "Σχόλια"
                .DataSource = TmpDtsrc
                .DisplayMember = "Σχόλια"

            End With
            dgvContacts_ViewEdit.Columns.Insert(ColId, dgvColDropDownA)

            Dim dgvColActivityAdd As New DataGridViewButtonColumn
            With dgvColActivityAdd
                .DataPropertyName = "Δημιουργία Δραστηριότητας"
                .HeaderText = "Δημιουργία Δραστηριότητας"
                .Name = "Δημιουργία Δραστηριότητας"
                .Text = "Δημιουργία..."
                .UseColumnTextForButtonValue = True
            End With
            ' Inserting at Count - 1 puts each button column just before the last column,
            ' "Καταχωρήθηκε από", so the grid ends with create, edit, then owner.
            dgvContacts_ViewEdit.Columns.Insert(dgvContacts_ViewEdit.Columns.Count - 1, dgvColActivityAdd)

            Dim dgvColActivityEdit As New DataGridViewButtonColumn
            With dgvColActivityEdit
                .DataPropertyName = "Επεξεργασία-Τερματισμός Δραστηριότητας"
                .HeaderText = "Επεξεργασία-Τερματισμός Δραστηριότητας"
                .Name = "Επεξεργασία-Τερματισμός Δραστηριότητας"
                .Text = "Επεξεργασία-Τερματισμός..."
                .UseColumnTextForButtonValue = True
            End With
            dgvContacts_ViewEdit.Columns.Insert(dgvContacts_ViewEdit.Columns.Count - 1, dgvColActivityEdit)

            ' The loop below first makes every column read-only and then re-enables the names in
            ' colReadonlyArray; sorting is turned off on all columns and the ID column is hidden.
            Dim colHideArray() = {"tblCOVID_KrousmaEpafiID"}
            Dim colReadonlyArray() = {"Ημ. Διάγνωσης ή Έναρξης Συμπτωμάτων ή Επαφής",
                                      "Τελική Ημερομηνία Επιστροφής",
                                      "Ημερομηνία γνωστοποίησης στο σχολείο",
                                      "Πρώτη ημερομηνία Επιστροφής (Επαφές)",
                                      "Δεύτερη ημερομηνία Επιστροφής (Επαφές)",
                                      "Πρώτη ημερομηνία Επιστροφής (Κρούσμα)",
                                      "Ημερομηνία Επιστροφής (Κρούσμα)",
                                      "Σχόλια",
                                      "Δικαίωμα Test to Stay",
                                      "Εμβόλιο / Νόσηση"}


            For Each c As DataGridViewColumn In dgvContacts_ViewEdit.Columns
                c.ReadOnly = True
                c.SortMode = DataGridViewColumnSortMode.NotSortable
                If colHideArray.Contains(c.Name) Then c.Visible = False
                If colReadonlyArray.Contains(c.Name) Then c.ReadOnly = False
            Next

            ' Column sizing follows chkFitColumns, by the same rule as
            ' chkFitColumns_CheckedChanged.
            If chkFitColumns.Checked Then
                dgvContacts_ViewEdit.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            Else
                dgvContacts_ViewEdit.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            End If

            modifiedRows = Nothing
            Me.Cursor = Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' Handles clicks on the two button columns; header clicks, with RowIndex -1, are ignored.
    ''' Creating an activity is allowed only for a record without one, and a vaccinated contact
    ''' needs confirmation with No as the default button. Editing needs an existing activity.
    ''' </summary>
    Private Sub dgvContacts_ViewEdit_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvContacts_ViewEdit.CellClick
        'Φτιαχνουμε δραστηριότητα για τον μαθητή
        If e.RowIndex >= 0 And e.ColumnIndex = dgvContacts_ViewEdit.Columns("Δημιουργία Δραστηριότητας").Index Then
            'boro na dimiourgiso nea drastiriotita
            If IsDBNull(dgvContacts_ViewEdit.CurrentRow.Cells("ID Δραστηριότητας").Value) Then
                Dim F_lngID As Integer = dgvContacts_ViewEdit("tblCOVID_KrousmaEpafiID", e.RowIndex).Value
                Dim F_Comment As String = dgvContacts_ViewEdit("Σχόλια", e.RowIndex).Value
                Dim F_IsFully_Vaccinated As Boolean = dgvContacts_ViewEdit("Εμβόλιο / Νόσηση", e.RowIndex).Value
                Dim allowCreateActivity As Boolean = True
                If F_IsFully_Vaccinated And F_Comment = "Επαφή" Then
                    If MessageBox.Show("Η Επαφή αφορά σε εμβολιασμένο μαθητή." + vbNewLine + "Σίγουρα θέλετε να δημιουργήσετε δραστηριότητα;", "Επιβεβαίωση", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                        allowCreateActivity = False
                    End If
                End If
                If allowCreateActivity Then
                    CreateActivity(e.RowIndex)
                End If
            Else
                MsgBox("Η δραστηριότητα υπάρχει ήδη.", vbOKOnly, "Υπάρχει δραστηριότητα")
            End If
        End If

        If e.RowIndex >= 0 And e.ColumnIndex = dgvContacts_ViewEdit.Columns("Επεξεργασία-Τερματισμός Δραστηριότητας").Index Then
            If IsDBNull(dgvContacts_ViewEdit.CurrentRow.Cells("ID Δραστηριότητας").Value) Then
                MsgBox("Δεν υπάρχει δραστηριότητα.", vbOKOnly, "Δεν υπάρχει δραστηριότητα")
            Else
                Dim F_lngID As Integer = dgvContacts_ViewEdit("tblCOVID_KrousmaEpafiID", e.RowIndex).Value
                EditActivity(e.RowIndex)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Changing the date reloads the review grid; the date filters records only while chkViewByDate
    ''' is checked.
    ''' </summary>
    Private Sub DateTimePicker1_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker1.ValueChanged
        Call Load_dgvContacts_ViewEdit()
    End Sub

    Private Sub chkViewByDate_CheckedChanged(sender As Object, e As EventArgs) Handles chkViewByDate.CheckedChanged
        DateTimePicker1.Enabled = chkViewByDate.Checked
        Call Load_dgvContacts_ViewEdit()
    End Sub

    ''' <summary>
    ''' Opens FrmAddActivity prefilled for the student in the given row and, if an activity is
    ''' saved, links it to the record. The description starts with the server date as yyyyMMdd
    ''' followed by class, AM and names. The recurrence runs daily from the day after the server
    ''' date to the day before the final return date, so a final return on day F gives a last
    ''' occurrence on F-1.
    ''' </summary>
    Private Sub CreateActivity(rowIndex As Integer)
        Me.Cursor = Cursors.WaitCursor
        Dim strAM As String = dgvContacts_ViewEdit("ΑΜ", rowIndex).Value
        Dim strLName As String = dgvContacts_ViewEdit("Επώνυμο", rowIndex).Value
        Dim strFName As String = dgvContacts_ViewEdit("Όνομα", rowIndex).Value
        Dim strClass As String = dgvContacts_ViewEdit("Τμήμα", rowIndex).Value
        Dim AutoAddCovidActivity As String = dgvContacts_ViewEdit("Σχόλια", rowIndex).Value
        Dim lngc_ID As String = dgvContacts_ViewEdit("tblCOVID_KrousmaEpafiID", rowIndex).Value
        'for potential multiple save
        Dim ams As String() = Nothing
        ' ams starts as Nothing, so only the first branch runs and the array holds this one AM.
        If IsNothing(ams) Then
            ReDim ams(0)
            ams(0) = strAM
        Else
            ReDim Preserve ams(ams.Length)
            ams(ams.Length - 1) = strAM
        End If

        With FrmAddActivity
            ._AMs = ams
            .txtActDesc.Text = GetDateTimeFromSQLServer.ToString("yyyyMMdd") + " - " + strClass + " " + strAM + " " + strLName + " " + strFName

            .dt_ = DateTimePicker1.Value
            Dim Rccs_From As String = GetDateTimeFromSQLServer.AddDays(1).ToString("yyyy/MM/dd")
            Dim Rccs_To As String = CDate(dgvContacts_ViewEdit("Τελική Ημερομηνία Επιστροφής", rowIndex).Value).AddDays(-1).ToString("yyyy/MM/dd")
            ' The tag packs the recurrence as semicolon-separated fields: start date, Daily,
            ' Every, 1, Date, end date.
            .lblReccurence.Tag = Rccs_From + ";Daily;Every;1;Date;" + Rccs_To + ";"
            .cbRpt.Checked = True
            .cbFromPer.SelectedIndex = 0
            .cbToPer.SelectedIndex = .cbToPer.Items.Count - 1
            .chkActivityLocked.Checked = True
            .chkIncludeInDDK.Checked = False
            .CopyActivity = True
            .autoAddCovidActivity = AutoAddCovidActivity
            .cmdSave.Select()
            .ShowDialog()

            ' retLastRecID of -1 means no activity was saved, and the record stays unlinked.
            Dim lngLastID As Integer = .retLastRecID
            .Dispose()
            'Need to register lastid on(table) Table dgvContacts_ViewEdit
            If lngLastID <> -1 Then
                ' The activity date shown and stored is the server date at this moment, written as
                ' yyyy/MM/dd.
                dgvContacts_ViewEdit("ID Δραστηριότητας", rowIndex).Value = lngLastID
                dgvContacts_ViewEdit("Ημ. Καταχώρησης δραστηριότητας", rowIndex).Value = GetDateTimeFromSQLServer.ToString("yyyy/MM/dd")
                Dim dtActivityDate As String = CDate(dgvContacts_ViewEdit("Ημ. Καταχώρησης δραστηριότητας", rowIndex).Value).ToString("yyyy/MM/dd")
                Dim SQL = "UPDATE tblCOVID_KrousmaEpafi SET ActivityDate = '" & dtActivityDate & "', ActivityID = " & lngLastID & " WHERE tblCOVID_KrousmaEpafiID=" & lngc_ID
                RunSqlAccessR(SQL, -10)

                'Update table on database tblCOVID_KrousmaEpafi with info.
                Call Load_dgvContacts_ViewEdit()
            End If

            Me.Cursor = Cursors.Default
        End With
    End Sub

    ''' <summary>
    ''' Opens the linked activity for editing when it still exists in Activities. If it has been
    ''' deleted, the user is told, the link on this record is cleared and the grid reloaded, so the
    ''' row can be given a new activity.
    ''' </summary>
    Private Sub EditActivity(rowIndex As Integer)
        Dim lngActivityID As Object = dgvContacts_ViewEdit("ID Δραστηριότητας", rowIndex).Value
        Dim SQL1 As String = "SELECT ActivityID FROM Activities WHERE ActivityID=" & lngActivityID
        Dim DrpActivitiesid As DataTable = RunSqlAccessR(SQL1, -10)
        If DrpActivitiesid.Rows.Count > 0 Then
            With FrmAddActivity
                .ActivityID = lngActivityID
                .ShowDialog()
                .Dispose()
            End With
        Else
            MsgBox("Η δραστηριότητα δεν υπάρχει. Πιθανόν να έχει διαγραφεί από την οθόνη δραστηριοτήτων.", vbOKOnly, "Δεν βρέθηκε η Δραστηριότητα")
            'Cleaning the information vars...
            Dim lngc_ID As Integer = dgvContacts_ViewEdit("tblCOVID_KrousmaEpafiID", rowIndex).Value
            SQL1 = "UPDATE tblCOVID_KrousmaEpafi SET ActivityDate = null, ActivityID = null WHERE tblCOVID_KrousmaEpafiID=" & lngc_ID
            RunSqlAccessR(SQL1, -10)
            Call Load_dgvContacts_ViewEdit()

        End If

    End Sub

    Private Sub chkFitColumns_CheckedChanged(sender As Object, e As EventArgs) Handles chkFitColumns.CheckedChanged
        If chkFitColumns.Checked Then
            dgvContacts_ViewEdit.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        Else
            dgvContacts_ViewEdit.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        End If
    End Sub

    ''' <summary>
    ''' Showing the list tab rebuilds its grid for the date in DateTimePicker2.
    ''' </summary>
    Private Sub TabPage3_VisibleChanged(sender As Object, e As EventArgs) Handles TabPage3.VisibleChanged
        If TabPage3.Visible Then
            Call Load_dgvQuarantine()
        End If
    End Sub

    ''' <summary>
    ''' Lists records active on DateTimePicker2's day: notified on or before it and with a final
    ''' return date after it, so a record notified on day L with final return on day F is listed
    ''' from L through F-1. "Αυτοπεριορισμό" keeps unvaccinated students plus every case and
    ''' preventive entry, "Test to Stay" keeps unvaccinated contacts with the option set, and any
    ''' other text keeps unvaccinated students plus every case. Dates are sent to SQL as yyyy/MM/dd
    ''' text.
    ''' </summary>
    Private Sub Load_dgvQuarantine()

        dgvQuarantine.DataSource = Nothing
        While dgvQuarantine.Columns.Count > 0
            dgvQuarantine.Columns.RemoveAt(0)
        End While
        ' With no view chosen, setting index 0 raises cbInfoSelection_SelectedIndexChanged, which
        ' calls this method again and builds the grid.
        If cbInfoSelection.SelectedIndex = -1 Then
            cbInfoSelection.SelectedIndex = 0
        Else
            Dim SQL As String
            Select Case cbInfoSelection.Text
                Case "Αυτοπεριορισμό"
                    SQL = "SELECT tblCOVID_KrousmaEpafiID, StudentAM, LastName, FirstName, Class, ZeroDate, LearnDate, ActivityDate, ActivityID, Contacts_FirstReturnDate, Contacts_SecondReturnDate, Illness_FirstReturnDate, Illness_ReturnDate, Final_ReturnDate, Comments, Option_Test2Stay, IsFully_Vaccinated FROM tblCOVID_KrousmaEpafi JOIN Students ON tblCOVID_KrousmaEpafi.StudentAM=Students.AM" _
                    & " WHERE LearnDate<='" & DateTimePicker2.Value.ToString("yyyy/MM/dd") & "' AND " _
                    & " Final_ReturnDate>'" & DateTimePicker2.Value.ToString("yyyy/MM/dd") & "' AND ((IsFully_Vaccinated=0 OR IsFully_Vaccinated is null) OR Comments='Κρούσμα' OR Comments='Προληπτικά')" _
                    & " ORDER BY Class, LastName, FirstName"
                Case "Test to Stay"
                    SQL = "SELECT tblCOVID_KrousmaEpafiID, StudentAM, LastName, FirstName, Class, ZeroDate, LearnDate, ActivityDate, ActivityID, Contacts_FirstReturnDate, Contacts_SecondReturnDate, Illness_FirstReturnDate, Illness_ReturnDate, Final_ReturnDate, Comments, Option_Test2Stay, IsFully_Vaccinated FROM tblCOVID_KrousmaEpafi JOIN Students ON tblCOVID_KrousmaEpafi.StudentAM=Students.AM" _
                    & " WHERE LearnDate<='" & DateTimePicker2.Value.ToString("yyyy/MM/dd") & "' AND " _
                    & " Final_ReturnDate>'" & DateTimePicker2.Value.ToString("yyyy/MM/dd") & "' AND (IsFully_Vaccinated=0 OR IsFully_Vaccinated is null) AND Option_Test2Stay=1 And Comments='Επαφή'" _
                    & " ORDER BY Class, LastName, FirstName"
                Case Else
                    SQL = "SELECT tblCOVID_KrousmaEpafiID, StudentAM, LastName, FirstName, Class, ZeroDate, LearnDate, ActivityDate, ActivityID, Contacts_FirstReturnDate, Contacts_SecondReturnDate, Illness_FirstReturnDate, Illness_ReturnDate, Final_ReturnDate, Comments, Option_Test2Stay, IsFully_Vaccinated FROM tblCOVID_KrousmaEpafi JOIN Students ON tblCOVID_KrousmaEpafi.StudentAM=Students.AM" _
                    & " WHERE LearnDate<='" & DateTimePicker2.Value.ToString("yyyy/MM/dd") & "' AND " _
                    & " Final_ReturnDate>'" & DateTimePicker2.Value.ToString("yyyy/MM/dd") & "' AND ((IsFully_Vaccinated=0 OR IsFully_Vaccinated is null) OR Comments='Κρούσμα')" _
                    & " ORDER BY Class, LastName, FirstName"
            End Select

            Dim tmp As DataTable = RunSqlAccessR(SQL, -10)

            Dim tbl As New DataTable
            tbl.Columns.Add("tblCOVID_KrousmaEpafiID", System.Type.GetType("System.Int32"))
            tbl.Columns.Add("ΑΜ", System.Type.GetType("System.Int32"))
            tbl.Columns.Add("Επώνυμο", System.Type.GetType("System.String"))
            tbl.Columns.Add("Όνομα", System.Type.GetType("System.String"))
            tbl.Columns.Add("Τμήμα", System.Type.GetType("System.String"))
            tbl.Columns.Add("Σχόλια", System.Type.GetType("System.String"))
            tbl.Columns.Add("Ημ. Διάγνωσης ή Έναρξης Συμπτωμάτων ή Επαφής", System.Type.GetType("System.DateTime"))
            tbl.Columns.Add("Ημερομηνία γνωστοποίησης στο σχολείο", System.Type.GetType("System.DateTime"))
            tbl.Columns.Add("Πρώτη ημερομηνία Επιστροφής (Επαφές)", System.Type.GetType("System.DateTime"))
            tbl.Columns.Add("Δεύτερη ημερομηνία Επιστροφής (Επαφές)", System.Type.GetType("System.DateTime"))
            tbl.Columns.Add("Πρώτη ημερομηνία Επιστροφής (Κρούσμα)", System.Type.GetType("System.DateTime"))
            tbl.Columns.Add("Ημερομηνία Επιστροφής (Κρούσμα)", System.Type.GetType("System.DateTime"))
            tbl.Columns.Add("Τελική Ημερομηνία Επιστροφής", System.Type.GetType("System.DateTime"))
            tbl.Columns.Add("Δικαίωμα Test to Stay", System.Type.GetType("System.Boolean"))

            For Each dr As DataRow In tmp.Rows
                Dim drA As DataRow = tbl.NewRow
                drA("tblCOVID_KrousmaEpafiID") = dr("tblCOVID_KrousmaEpafiID")
                drA("ΑΜ") = dr("StudentAM")
                drA("Επώνυμο") = dr("LastName")
                drA("Όνομα") = dr("FirstName")
                drA("Τμήμα") = dr("Class")
                drA("Σχόλια") = dr("Comments")
                drA("Ημ. Διάγνωσης ή Έναρξης Συμπτωμάτων ή Επαφής") = dr("ZeroDate")
                drA("Ημερομηνία γνωστοποίησης στο σχολείο") = dr("LearnDate")
                drA("Πρώτη ημερομηνία Επιστροφής (Επαφές)") = dr("Contacts_FirstReturnDate")
                drA("Δεύτερη ημερομηνία Επιστροφής (Επαφές)") = dr("Contacts_SecondReturnDate")
                drA("Πρώτη ημερομηνία Επιστροφής (Κρούσμα)") = dr("Illness_FirstReturnDate")
                drA("Ημερομηνία Επιστροφής (Κρούσμα)") = dr("Illness_ReturnDate")
                drA("Τελική Ημερομηνία Επιστροφής") = dr("Final_ReturnDate")
                drA("Δικαίωμα Test to Stay") = dr("Option_Test2Stay")

                tbl.Rows.Add(drA)
            Next

            dgvQuarantine.DataSource = tbl

            ' Every column ends read-only and unsortable; colReadonlyArray holds only an empty
            ' name, so no column is re-enabled. The count label shows the number of rows just
            ' bound.
            Dim colHideArray() = {"tblCOVID_KrousmaEpafiID"}
            Dim colReadonlyArray() = {""}


            For Each c As DataGridViewColumn In dgvQuarantine.Columns
                c.ReadOnly = True
                c.SortMode = DataGridViewColumnSortMode.NotSortable
                If colHideArray.Contains(c.Name) Then c.Visible = False
                If colReadonlyArray.Contains(c.Name) Then c.ReadOnly = False
            Next
            dgvQuarantine.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

            lblTotalQuarantine.Text = CType(dgvQuarantine.RowCount, String)
        End If
    End Sub

    ''' <summary>
    ''' Exports the list grid exactly as currently filtered.
    ''' </summary>
    Private Sub btnExport2Excel_Click(sender As Object, e As EventArgs) Handles btnExport2Excel.Click
        ExportExcel.ExportDGVtoExcel(dgvQuarantine)
    End Sub

    Private Sub DateTimePicker2_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker2.ValueChanged
        Call Load_dgvQuarantine()

    End Sub

    ''' <summary>
    ''' Writes each record whose ID is in modifiedRows back to tblCOVID_KrousmaEpafi, reading values
    ''' from its current grid row. The stored comment is read first, so a record changed from
    ''' "Κρούσμα" to anything else clears the student's recovery date in COVID_Test, while a record
    ''' that is a case sets it. The confirmation message appears even when nothing was modified.
    ''' </summary>
    Private Sub btnSaveChanges_Click(sender As Object, e As EventArgs) Handles btnSaveChanges.Click
        Me.Cursor = Cursors.WaitCursor

        If Not IsNothing(modifiedRows) Then
            Dim drtmp As DataTable
            Dim dgrow As DataGridViewRow
            ' Each row is found by ID. The grid is reloaded once, after every edited row has been
            ' written, so edits of later rows are still in the grid when they are saved.
            For Each ar As Integer In modifiedRows
                dgrow = Nothing
                For Each dg As DataGridViewRow In dgvContacts_ViewEdit.Rows
                    ' Rows are matched by ID rather than position; an ID whose row is no longer
                    ' shown is skipped.
                    If dg.Cells("tblCOVID_KrousmaEpafiID").Value = ar Then
                        dgrow = dg
                        Exit For
                    End If
                Next
                If Not IsNothing(dgrow) Then
                    Dim ZeroDate As Date = If(IsDBNull(dgrow.Cells("Ημ. Διάγνωσης ή Έναρξης Συμπτωμάτων ή Επαφής").Value) = True, Nothing, dgrow.Cells("Ημ. Διάγνωσης ή Έναρξης Συμπτωμάτων ή Επαφής").Value)
                    Dim LearnDate As Date = If(IsDBNull(dgrow.Cells("Ημερομηνία γνωστοποίησης στο σχολείο").Value) = True, Nothing, dgrow.Cells("Ημερομηνία γνωστοποίησης στο σχολείο").Value)
                    Dim Contacts_FirstReturnDate As Date = If(IsDBNull(dgrow.Cells("Πρώτη ημερομηνία Επιστροφής (Επαφές)").Value) = True, Nothing, dgrow.Cells("Πρώτη ημερομηνία Επιστροφής (Επαφές)").Value)
                    Dim Contacts_SecondReturnDate As Date = If(IsDBNull(dgrow.Cells("Δεύτερη ημερομηνία Επιστροφής (Επαφές)").Value) = True, Nothing, dgrow.Cells("Δεύτερη ημερομηνία Επιστροφής (Επαφές)").Value)
                    Dim Illness_FirstReturnDate As Date = If(IsDBNull(dgrow.Cells("Πρώτη ημερομηνία Επιστροφής (Κρούσμα)").Value) = True, Nothing, dgrow.Cells("Πρώτη ημερομηνία Επιστροφής (Κρούσμα)").Value)
                    Dim Illness_ReturnDate As Date = If(IsDBNull(dgrow.Cells("Ημερομηνία Επιστροφής (Κρούσμα)").Value) = True, Nothing, dgrow.Cells("Ημερομηνία Επιστροφής (Κρούσμα)").Value)
                    Dim Final_ReturnDate As Date = If(IsDBNull(dgrow.Cells("Τελική Ημερομηνία Επιστροφής").Value) = True, Nothing, dgrow.Cells("Τελική Ημερομηνία Επιστροφής").Value)
                    Dim Comments As String = dgrow.Cells("Σχόλια").Value
                    Dim Option_Test2Stay As Integer = dgrow.Cells("Δικαίωμα Test to Stay").Value
                    Dim IsFully_Vaccinated As Integer = dgrow.Cells("Εμβόλιο / Νόσηση").Value

                    Dim SQLr As String = "SELECT Comments FROM tblCOVID_KrousmaEpafi WHERE tblCOVID_KrousmaEpafiID=" & ar
                    drtmp = RunSqlAccessR(SQLr, -10)
                    Dim deleteZeroDate As Boolean = False
                    If drtmp.Rows.Count > 0 Then
                        'Αν ο χρήστης αντί για Κρούσμα εδώσει Επαφή
                        If drtmp.Rows(0)("Comments") = "Κρούσμα" And Comments <> "Κρούσμα" Then
                            deleteZeroDate = True
                        End If
                    End If

                    SQLr = "UPDATE tblCOVID_KrousmaEpafi SET ZeroDate = '" & ZeroDate.ToString("yyyy/MM/dd") & "'" _
                         & ", LearnDate = '" & LearnDate.ToString("yyyy/MM/dd") & "'" _
                         & ", Contacts_FirstReturnDate = '" & Contacts_FirstReturnDate.ToString("yyyy/MM/dd") & "'" _
                         & ", Contacts_SecondReturnDate = '" & Contacts_SecondReturnDate.ToString("yyyy/MM/dd") & "'" _
                         & ", Illness_FirstReturnDate = '" & Illness_FirstReturnDate.ToString("yyyy/MM/dd") & "'" _
                         & ", Illness_ReturnDate = '" & Illness_ReturnDate.ToString("yyyy/MM/dd") & "'" _
                         & ", Final_ReturnDate = '" & Final_ReturnDate.ToString("yyyy/MM/dd") & "'" _
                         & ", Comments = '" & Replace(Comments, "'", "''") & "'" _
                         & ", Option_Test2Stay=" & Option_Test2Stay _
                         & ", IsFully_Vaccinated=" & IsFully_Vaccinated _
                         & " WHERE tblCOVID_KrousmaEpafiID=" & ar

                    RunSqlAccessR(SQLr, -10)

                    Dim StudentAM As String = dgrow.Cells("ΑΜ").Value
                    updateTableCOVID_Test(StudentAM, ZeroDate, Comments, deleteZeroDate)
                    ' UpdateCovidDates runs after every saved row here, whereas
                    ' SaveChangesTodgvContacts calls it once per batch.
                    FrmGeneralSettings.UpdateCovidDates(True)
                End If
            Next
            Call Load_dgvContacts_ViewEdit()
            modifiedRows = Nothing
        End If
        Me.Cursor = Cursors.Default

        MsgBox("Η αποθήκευση ολοκληρώθηκε", vbOKOnly, "Αποθήκευση")

    End Sub
    ''' <summary>
    ''' Records the edited row's ID once. The ID is read from the row, so btnSaveChanges_Click can
    ''' later find the row by ID wherever it sits in the grid.
    ''' </summary>
    Private Sub dgvContacts_ViewEdit_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvContacts_ViewEdit.CellValueChanged
        If IsNothing(modifiedRows) Then
            ReDim modifiedRows(0)
            modifiedRows(0) = dgvContacts_ViewEdit("tblCOVID_KrousmaEpafiID", e.RowIndex).Value
        Else
            If Not modifiedRows.Contains(dgvContacts_ViewEdit("tblCOVID_KrousmaEpafiID", e.RowIndex).Value) Then
                ReDim Preserve modifiedRows(modifiedRows.Length)
                modifiedRows(modifiedRows.Length - 1) = dgvContacts_ViewEdit("tblCOVID_KrousmaEpafiID", e.RowIndex).Value
            End If
        End If
    End Sub

    Private Sub cbInfoSelection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbInfoSelection.SelectedIndexChanged
        Call Load_dgvQuarantine()
    End Sub

    Private Sub btnPrintInfo_Click(sender As Object, e As EventArgs) Handles btnPrintInfo.Click
        Call PrintInfo()
    End Sub

    ''' <summary>
    ''' Paging state shared by PrintInfo and the repeated PrintDocumentInfo_PrintPage calls:
    ''' lastRecordID is the 1-based number of the last list row already drawn. PrintInfo resets both
    ''' before each print or preview.
    ''' </summary>
    Dim currentPageNumber As Integer = 1
    Dim lastRecordID As Integer = 0

    ''' <summary>
    ''' Prints or previews the list grid on A4 landscape with margins of 50 hundredths of an inch;
    ''' A4 is applied only if the default printer offers it. OK in the print dialog prints directly,
    ''' while closing it any other way opens a preview of the same document.
    ''' </summary>
    Private Sub PrintInfo()
        currentPageNumber = 1
        lastRecordID = 0

        Dim PrintedDocument = New PrintDocument()
        AddHandler PrintedDocument.PrintPage, AddressOf PrintDocumentInfo_PrintPage
        Dim pDialog As PrintDialog = New PrintDialog()
        Dim pDialogResult As DialogResult

        For i = 0 To PrintedDocument.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If PrintedDocument.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = PaperKind.A4 Then
                PrintedDocument.DefaultPageSettings.PaperSize = PrintedDocument.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                Exit For
            End If
        Next

        PrintedDocument.DefaultPageSettings.Landscape = True

        PrintedDocument.DefaultPageSettings.Margins.Left = 50
        PrintedDocument.DefaultPageSettings.Margins.Right = 50
        PrintedDocument.DefaultPageSettings.Margins.Top = 50
        PrintedDocument.DefaultPageSettings.Margins.Bottom = 50

        pDialog.Document = PrintedDocument

        pDialogResult = pDialog.ShowDialog()

        ' If the result from the modal page dialog is OK, the user has clicked
        ' print, so print the page.
        If pDialogResult = Windows.Forms.DialogResult.OK Then
            PrintedDocument.Print()
        Else
            Dim PrintPreviewDialog As New PrintPreviewDialog
            PrintPreviewDialog.Document = PrintedDocument
            PrintPreviewDialog.ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' Draws one page of the list: school name and year above the top margin, a title chosen by the
    ''' view, the selected date, a header row, then grid rows from lastRecordID + 1 onward. A page
    ''' break is requested when the next row might not fit and rows remain; the next call repeats
    ''' the headings and resumes after the last drawn row. Without settings data a message is shown
    ''' and nothing is drawn.
    ''' </summary>
    Sub PrintDocumentInfo_PrintPage(sender As Object, e As PrintPageEventArgs)

        Dim x As Single = e.MarginBounds.Left
        Dim y As Single = e.MarginBounds.Top
        Dim rect As RectangleF
        Dim br As Brush = Brushes.Black
        Dim sf As New StringFormat(StringFormatFlags.LineLimit) With {.LineAlignment = StringAlignment.Center}
        Dim Normal_font As New Font("Arial", 9, FontStyle.Regular)
        Dim Bold_font As New Font("Arial", 12, FontStyle.Regular)
        Dim BoldUnderline_font As New Font("Arial", 12, FontStyle.Bold Or FontStyle.Underline)

        Dim SettingsData = From Settings As DataRow In mdCopyTablesToPublicVar.Settings_
                           Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear")

        ' Only the first settings row supplies the school name and year.
        If SettingsData.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." + vbNewLine +
                   "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", vbInformation, "Όνομα Σχολείου και Σχολική χρονιά")
            DisposeAll(Normal_font, Bold_font, BoldUnderline_font)
            Return
        End If

        'Line 1
        sf.Alignment = StringAlignment.Near
        rect = New RectangleF(x, y - 30, e.MarginBounds.Width / 2, 22)
        e.Graphics.DrawString(SettingsData(0).SchoolName, Normal_font, Brushes.Black, rect, sf)
        x += rect.Width
        sf.Alignment = StringAlignment.Far
        rect = New RectangleF(x, y - 30, e.MarginBounds.Width / 2, 22)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & SettingsData(0).SchoolYear, Normal_font, Brushes.Black, rect, sf)

        'End Line1
        x = e.MarginBounds.Left
        y = e.MarginBounds.Top
        sf.Alignment = StringAlignment.Center
        rect = New RectangleF(x, y, e.MarginBounds.Width, 22)
        Dim tmpStr As String = ""
        ' The title follows the view chosen in cbInfoSelection; every view other than "Test to
        ' Stay" reaches the self-isolation title, at the latest through Case Else.
        Select Case cbInfoSelection.Text
            Case "Αυτοπεριοριμό"
                tmpStr = "Κατάλογος μαθητών που βρίσκονται σε αυτοπεριορισμό"
            Case "Test to Stay"
                tmpStr = "Κατάλογος μαθητών που έχουν δικαίωμα στο μέτρο Test to Stay"
            Case Else
                tmpStr = "Κατάλογος μαθητών που βρίσκονται σε αυτοπεριορισμό"
        End Select
        e.Graphics.DrawString(tmpStr, BoldUnderline_font, Brushes.Black, rect, sf)

        'Print date now
        x = e.MarginBounds.Left
        y += rect.Height
        y += 20

        sf.Alignment = StringAlignment.Near
        rect = New RectangleF(x, y, e.MarginBounds.Width, 22)
        e.Graphics.DrawString("Ημερομηνία: " + DateTimePicker2.Value.ToString("dddd, dd MMMM yyyy"), Bold_font, Brushes.Black, rect, sf)
        y += rect.Height

        'Now lets begin by drawing the Headers.
        Dim aa As Integer = 40
        Dim bb As Integer = 50
        Dim cc As Integer = 150
        Dim dd As Integer = 150
        Dim ee As Integer = 60
        Dim ff As Integer = 120
        Dim gg As Integer = 120
        Dim hh As Integer = 130
        Dim ii As Integer = 120
        Dim jj As Integer = 100
        ' The fixed widths add up to 1040. The difference from the margin width is split between
        ' surname and first-name columns: with a margin width of 1069 the extra 29 becomes 14 for
        ' the surname (14.5 rounds to even) and 15 for the first name. A narrower page shrinks
        ' both columns the same way.
        Dim colWidth As Integer = aa + bb + cc + dd + ee + ff + gg + hh + ii + jj
        'we need to see if we can increase columns
        Dim increaseCellwidth As Integer = e.MarginBounds.Width - colWidth
        cc += CType(increaseCellwidth / 2, Integer)
        dd += increaseCellwidth - CType(increaseCellwidth / 2, Integer)

        ' Header cells are 110 high so the long date captions can wrap; data rows are set back to
        ' 22 below.
        Dim heighCell As Integer = 110

        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        'Α/Α
        rect = New RectangleF(x, y, aa, heighCell)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
        e.Graphics.DrawString("Α/Α", Bold_font, Brushes.Black, rect, sf)
        x += rect.Width
        'ΑΜ
        sf.LineAlignment = StringAlignment.Center
        rect = New RectangleF(x, y, bb, heighCell)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
        e.Graphics.DrawString("ΑΜ", Bold_font, Brushes.Black, rect, sf)
        x += rect.Width
        'Επώνυμο
        sf.LineAlignment = StringAlignment.Center
        rect = New RectangleF(x, y, cc, heighCell)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
        e.Graphics.DrawString("Επώνυμο", Bold_font, Brushes.Black, rect, sf)
        x += rect.Width
        'Όνομα
        sf.LineAlignment = StringAlignment.Center
        rect = New RectangleF(x, y, dd, heighCell)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
        e.Graphics.DrawString("Όνομα", Bold_font, Brushes.Black, rect, sf)
        x += rect.Width
        'Τμήμα
        sf.LineAlignment = StringAlignment.Center
        rect = New RectangleF(x, y, ee, heighCell)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
        e.Graphics.DrawString("Τμήμα", Bold_font, Brushes.Black, rect, sf)
        x += rect.Width
        'Σχόλια
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        rect = New RectangleF(x, y, ff, heighCell)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
        e.Graphics.DrawString("Σχόλια", Bold_font, Brushes.Black, rect, sf)
        x += rect.Width
        'Ημ__Διάγνωσης_ή_Έναρξης_Συμπτωμάτων_ή_Επαφής
        rect = New RectangleF(x, y, gg, heighCell)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
        e.Graphics.DrawString("Ημ. Διάγνωσης ή Έναρξης Συμπτωμάτων ή Επαφής", Bold_font, Brushes.Black, rect, sf)
        x += rect.Width
        'Ημερομηνία γνωστοποίησης στο σχολείο
        rect = New RectangleF(x, y, hh, heighCell)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
        e.Graphics.DrawString("Ημερομηνία γνωστοποίησης στο σχολείο", Bold_font, Brushes.Black, rect, sf)
        x += rect.Width
        'Τελική Ημερομηνία Επιστροφής
        rect = New RectangleF(x, y, ii, heighCell)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
        e.Graphics.DrawString("Τελική Ημερομηνία Επιστροφής", Bold_font, Brushes.Black, rect, sf)
        x += rect.Width
        'Δικαίωμα Test to stay 
        rect = New RectangleF(x, y, jj, heighCell)
        e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
        e.Graphics.DrawString("Δικαίωμα Test to Stay", Bold_font, Brushes.Black, rect, sf)
        x += rect.Width

        x = e.MarginBounds.Left
        y += rect.Height

        Dim i As Integer = 0
        For Each dgrow As DataGridViewRow In dgvQuarantine.Rows

            i += 1
            ' Rows drawn on earlier pages are skipped by their 1-based number.
            If i <= lastRecordID Then
                Continue For
            End If


            heighCell = 22

            Dim dateNotOne As Boolean = False
            Dim tmp1 As String = ""
            Dim tmp2 As String = ""
            ' For a contact whose first return date is from 2020 on and differs from the final
            ' date, the cell shows both dates on two lines joined by " ή", and the row doubles to
            ' 44. A final date before 2020 prints as blank.
            If dgrow.Cells("Σχόλια").Value = "Επαφή" Then
                If Not dgrow.Cells("Πρώτη ημερομηνία Επιστροφής (Επαφές)").Value < "2020/1/1" And dgrow.Cells("Πρώτη ημερομηνία Επιστροφής (Επαφές)").Value <> dgrow.Cells("Τελική Ημερομηνία Επιστροφής").Value Then
                    tmp1 = CDate(dgrow.Cells("Πρώτη ημερομηνία Επιστροφής (Επαφές)").Value).ToString("dd/MM/yyyy") + " ή" + vbNewLine
                    dateNotOne = True
                End If
            End If
            tmp1 += If(CDate(dgrow.Cells("Τελική Ημερομηνία Επιστροφής").Value) < CDate("2020/1/1"), "", CDate(dgrow.Cells("Τελική Ημερομηνία Επιστροφής").Value).ToString("dd/MM/yyyy"))

            ' Cases build the same two-line text from the first case return date; the final-return
            ' column prints tmp2 for a case and tmp1 for everything else.
            If dgrow.Cells("Σχόλια").Value = "Κρούσμα" Then
                If Not dgrow.Cells("Πρώτη ημερομηνία Επιστροφής (Κρούσμα)").Value < "2020/1/1" And dgrow.Cells("Πρώτη ημερομηνία Επιστροφής (Κρούσμα)").Value <> dgrow.Cells("Τελική Ημερομηνία Επιστροφής").Value Then
                    tmp2 = CDate(dgrow.Cells("Πρώτη ημερομηνία Επιστροφής (Κρούσμα)").Value).ToString("dd/MM/yyyy") + " ή" + vbNewLine
                    dateNotOne = True
                End If
            End If
            tmp2 += If(CDate(dgrow.Cells("Τελική Ημερομηνία Επιστροφής").Value) < CDate("2020/1/1"), "", CDate(dgrow.Cells("Τελική Ημερομηνία Επιστροφής").Value).ToString("dd/MM/yyyy"))

            If dateNotOne Then heighCell = 44

            ' Even-numbered rows get a light grey band across the full width, drawn before the
            ' cell borders and text so these stay on top.
            If i Mod 2 = 0 Then
                'Zugos 
                rect = New RectangleF(x, y, e.MarginBounds.Width, heighCell)
                e.Graphics.FillRectangle(Brushes.LightGray, rect)
            End If
            ' Updated before the cells are drawn, so this row counts as printed for the next page.
            lastRecordID = i
            'Α/Α
            sf.Alignment = StringAlignment.Center
            rect = New RectangleF(x, y, aa, heighCell)
            e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
            e.Graphics.DrawString(i, Bold_font, Brushes.Black, rect, sf)
            x += rect.Width
            'ΑΜ
            sf.Alignment = StringAlignment.Center
            rect = New RectangleF(x, y, bb, heighCell)
            e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
            e.Graphics.DrawString(dgrow.Cells("ΑΜ").Value, Bold_font, Brushes.Black, rect, sf)
            x += rect.Width
            'Επώνυμο
            sf.Alignment = StringAlignment.Near
            rect = New RectangleF(x, y, cc, heighCell)
            e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
            e.Graphics.DrawString(dgrow.Cells("Επώνυμο").Value, Bold_font, Brushes.Black, rect, sf)
            x += rect.Width
            'Όνομα
            sf.Alignment = StringAlignment.Near
            rect = New RectangleF(x, y, dd, heighCell)
            e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
            e.Graphics.DrawString(dgrow.Cells("Όνομα").Value, Bold_font, Brushes.Black, rect, sf)
            x += rect.Width
            'Τμήμα
            sf.Alignment = StringAlignment.Center
            rect = New RectangleF(x, y, ee, heighCell)
            e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
            e.Graphics.DrawString(dgrow.Cells("Τμήμα").Value, Bold_font, Brushes.Black, rect, sf)
            x += rect.Width
            'Σχόλια
            sf.Alignment = StringAlignment.Near
            rect = New RectangleF(x, y, ff, heighCell)
            e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
            e.Graphics.DrawString(dgrow.Cells("Σχόλια").Value, Bold_font, Brushes.Black, rect, sf)
            x += rect.Width
            'Ημ__Διάγνωσης_ή_Έναρξης_Συμπτωμάτων_ή_Επαφής
            sf.Alignment = StringAlignment.Near
            rect = New RectangleF(x, y, gg, heighCell)
            e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
            e.Graphics.DrawString(CDate(dgrow.Cells("Ημ. Διάγνωσης ή Έναρξης Συμπτωμάτων ή Επαφής").Value).ToString("dd/MM/yyyy"), Bold_font, Brushes.Black, rect, sf)
            x += rect.Width
            'Ημερομηνία γνωστοποίησης στο σχολείο
            rect = New RectangleF(x, y, hh, heighCell)
            e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
            e.Graphics.DrawString(CDate(dgrow.Cells("Ημερομηνία γνωστοποίησης στο σχολείο").Value).ToString("dd/MM/yyyy"), Bold_font, Brushes.Black, rect, sf)
            x += rect.Width
            'Τελική Ημερομηνία Επιστροφής
            rect = New RectangleF(x, y, ii, heighCell)
            e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
            e.Graphics.DrawString(If(dgrow.Cells("Σχόλια").Value = "Κρούσμα", tmp2, tmp1), Bold_font, Brushes.Black, rect, sf)
            x += rect.Width
            'Δικαίωμα Test to stay 
            rect = New RectangleF(x, y, jj, heighCell)
            e.Graphics.DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)
            e.Graphics.DrawString(If(CBool(dgrow.Cells("Δικαίωμα Test to Stay").Value), "Ναι", ""), Bold_font, Brushes.Black, rect, sf)
            x += rect.Width

            x = e.MarginBounds.Left
            y += rect.Height

            ' After each row, if the next row's top plus 20 passes the bottom margin and this is
            ' not the grid's last row, the page ends and the next call resumes after lastRecordID.
            If y + 20 > e.MarginBounds.Height + e.MarginBounds.Top And dgrow.Index <> dgvQuarantine.Rows.Count - 1 Then
                e.HasMorePages = True
                DisposeAll(Normal_font, Bold_font, BoldUnderline_font)
                Return
            End If

        Next
        DisposeAll(Normal_font, Bold_font, BoldUnderline_font)

    End Sub

    Private Sub dgvContacts_ViewEditSortBy_SelectedIndexChanged(sender As Object, e As EventArgs) Handles dgvContacts_ViewEditSortBy.SelectedIndexChanged
        Call Load_dgvContacts_ViewEdit()

    End Sub

    ''' <summary>
    ''' Enter in the list adds the chosen student and returns focus to the search box with its text
    ''' selected.
    ''' </summary>
    Private Sub cbStudents_KeyDown(sender As Object, e As KeyEventArgs) Handles cbStudents.KeyDown
        If e.KeyValue = Keys.Enter Then
            Call cmdAddContact.PerformClick()
            Call txtSearchTerm.Focus()
            Call txtSearchTerm.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Reloads the review grid when the chosen student has a numeric AM, which skips the moment
    ''' during rebinding when SelectedValue is not yet an AM.
    ''' </summary>
    Private Sub cbStudents1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbStudents1.SelectedIndexChanged
        If Not IsNothing(cbStudents1.SelectedValue) Then
            If IsNumeric(cbStudents1.SelectedValue) Then
                Dim lngAM As Integer = cbStudents1.SelectedValue
                Call Load_dgvContacts_ViewEdit()
            End If
        End If

    End Sub
    ''' <summary>
    ''' The student search box and list are usable only while the student filter is on; the grid
    ''' reloads on every change, with or without that filter.
    ''' </summary>
    Private Sub chkFilterByStudent_CheckedChanged(sender As Object, e As EventArgs) Handles chkFilterByStudent.CheckedChanged
        txtSearchTerm1.Enabled = chkFilterByStudent.Checked
        cbStudents1.Enabled = chkFilterByStudent.Checked
        Call Load_dgvContacts_ViewEdit()
    End Sub

End Class
