' Lets a teacher pick one of their class or co-teaching groups with a subject, then enter a grade
' choice and a coded comment for each student in that group, stored in tblPO. Load fills the grade
' legend labels and the group grid (dgvTmSynd). Selecting a group loads its students into dgvStGC.
' SaveChanges turns that grid's changed rows into DELETE, UPDATE or INSERT statements, refreshes
' PODate on every filled record and reloads the grid. The shared is_Dirty flag and the "(*)" title
' suffix, set by handlers that AddDirtyEvent attaches, drive the save prompts shown on group
' switch and on closing.
Imports System.Data.OleDb
Imports System.Data.DataTableExtensions
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.Common

Public Class frmPaidagogikesOmades
    ''' <summary>
    ''' Set by SetIsDirty. Cleared by SaveChanges, by declining to save on a group switch, and by
    ''' CmdSave_Click just before it closes the form.
    ''' </summary>
    Dim is_Dirty As Boolean = False
    Private Sub SetIsDirty(sender As Object, e As EventArgs)
        is_Dirty = True
        ' Checks the last three characters so repeated edits add the suffix only once; the code
        ' that clears the flag strips exactly those three characters again.
        If Strings.Right(Me.Text, 3) <> "(*)" Then Me.Text += "(*)"
    End Sub
    Private Sub AddDirtyEvent(ctrl As Control)
        ' Walks the control tree depth first and wires the change event of each recognised control
        ' type to SetIsDirty; it is called once, so each handler is attached only once.
        For Each Ctrlnew As Control In ctrl.Controls
            If TypeOf Ctrlnew Is TextBox Then
                Dim myCtrl As TextBox = Ctrlnew
                AddHandler CType(myCtrl, TextBox).TextChanged, AddressOf SetIsDirty
            End If

            If TypeOf Ctrlnew Is DataGridView Then
                Dim myCtrl As DataGridView = Ctrlnew
                AddHandler CType(myCtrl, DataGridView).CellValueChanged, AddressOf SetIsDirty
            End If

            If TypeOf Ctrlnew Is ComboBox Then
                Dim myCtrl As ComboBox = Ctrlnew
                AddHandler CType(myCtrl, ComboBox).SelectedIndexChanged, AddressOf SetIsDirty
                AddHandler CType(myCtrl, ComboBox).TextChanged, AddressOf SetIsDirty
            End If

            If TypeOf Ctrlnew Is CheckBox Then
                Dim myCtrl As CheckBox = Ctrlnew
                AddHandler CType(myCtrl, CheckBox).CheckedChanged, AddressOf SetIsDirty
            End If
            If TypeOf Ctrlnew Is DateTimePicker Then
                Dim myCtrl As DateTimePicker = Ctrlnew
                AddHandler CType(myCtrl, DateTimePicker).ValueChanged, AddressOf SetIsDirty
            End If

            If TypeOf Ctrlnew Is CheckedListBox Then
                Dim myCtrl As CheckedListBox = Ctrlnew
                AddHandler CType(myCtrl, CheckedListBox).ItemCheck, AddressOf SetIsDirty
            End If

            ' Recursion reaches controls nested inside containers such as panels or group boxes.
            If Ctrlnew.Controls.Count > 0 Then AddDirtyEvent(Ctrlnew)
        Next
    End Sub

    Private Sub FrmPaidagogikesOmades_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If is_Dirty Then
            If MsgBox("Υπάρχουν αλλαγές που χρειάζονται αποθήκευση." & Chr(13) & Chr(10) & _
                   "Σίγουρα θέλετε να κλείσετε το παράθυρο χωρίς να αποθηκευτούν οι αλλαγές;", vbInformation + vbYesNo, "Αποθήκευση") = vbNo Then
                ' Answering No keeps the form open; Yes closes it and discards unsaved edits.
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub FrmPaidagogikesOmades_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim sqlCmd As String = "SELECT SchoolType FROM Settings"
        Dim dt As DataTable = RunSqlAccessR(sqlCmd, -10, 0)
        Dim isMyk As Boolean = False
        LoadData()
        ' Handlers are attached only after LoadData, so changes made by the initial fill cannot
        ' set the flag.
        AddDirtyEvent(Me)
        SetSelect(Me)
    End Sub

    Private Sub LoadData()
        Me.Cursor = Cursors.WaitCursor
        Dim sqlCmd As String
        Dim dt As DataTable
        'Η ομαδοποίηση της δωδεκάβαθμης τα τελευταία χρόνια αλλάζει συνεχώς έτσι θα διαλέξω την διαμόρφωση που ισχύει τώρα.
        Dim myLabels1() As Label = {Label4, Label6, Label8, Label10, Label12, Label14}
        Dim myLabels2() As Label = {Label5, Label7, Label9, Label11, Label13, Label15}
        Dim grChoiceNo As Integer = 2
        sqlCmd = "SELECT PO_GradeChoices_Key FROM Settings"
        Dim i As Integer
        dt = RunSqlAccessR(sqlCmd, -10, 0)
        ' Assumes Settings has at least one row; a NULL key keeps the default set 2.
        If Not (IsDBNull(dt.Rows(0)("PO_GradeChoices_Key"))) Then grChoiceNo = dt.Rows(0)("PO_GradeChoices_Key")
        For Each outerkvp As KeyValuePair(Of Integer, Dictionary(Of String, String)) In PO_GradeChoices
            If outerkvp.Key = grChoiceNo Then
                For Each innerkvp As KeyValuePair(Of String, String) In outerkvp.Value
                    ' Entries with an empty value are skipped without using a label slot, so i
                    ' counts only the filled pairs. The chosen set must have at most six non-empty
                    ' entries, or indexing past the six labels throws.
                    If innerkvp.Value <> "" Then
                        myLabels1(i).Text = innerkvp.Key
                        myLabels2(i).Text = innerkvp.Value
                        i += 1
                    End If
                Next
            End If
        Next
        ' Blanks the unused label pairs: with 4 filled pairs, j runs from 4 to 5; with 6, the loop
        ' does not run.
        For j = i To 5
            myLabels1(j).Text = ""
            myLabels2(j).Text = ""
        Next
        ' Διάλεξε τα τμήματα απ'όπου διδάσκει ο καθηγητής ανεξαρτήτως αν επιλέχθηκε το μάθημα ως επιλογή από τους μαθητές.
        sqlCmd = "SELECT DISTINCT [TmSynd] AS [Τμήμα/Συνδιδασκαλία], [Subject] AS Μάθημα" & _
                  " FROM [TimeTable] JOIN StudentChoices on TimeTable.TmSynd=StudentChoices.Choice" & _
                  " WHERE Subject <> '' And TeacherName = '" & Replace(TeacherName, "'", "''") & "' " & _
                  "UNION " & _
                  " SELECT DISTINCT [TmSynd] AS [Τμήμα/Συνδιδασκαλία], [Subject] AS Μάθημα" & _
                  " FROM [TimeTable] JOIN Students on TimeTable.TmSynd=Students.Class" & _
                  " WHERE Subject <> '' And TeacherName = '" & Replace(TeacherName, "'", "''") & "'" & _
                  " ORDER BY TmSynd, Subject"
        ' The UNION joins groups reached through StudentChoices (elective or co-teaching choices)
        ' with groups reached through Students.Class (regular classes). A group therefore appears
        ' only if at least one student matches it, and UNION drops duplicate group/subject pairs.
        dt = RunSqlAccessR(sqlCmd, -10, 0)
        ' Binding can set a current row and raise SelectionChanged, which loads dgvStGC for the
        ' first group.
        dgvTmSynd.DataSource = dt
        dgvTmSynd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Prompts before the student grid is replaced. Answering Yes runs SaveChanges, which ends by
    ''' calling this handler again with the flag cleared, so the grid is reloaded twice. Answering
    ''' No drops the edits and clears the title marker.
    ''' </summary>
    Private Sub DgvTmSynd_SelectionChanged(sender As Object, e As EventArgs) Handles dgvTmSynd.SelectionChanged
        Me.Cursor = Cursors.WaitCursor
        If is_Dirty Then
            If MsgBox("Υπάρχουν αλλαγές που χρειάζονται αποθήκευση." & Chr(13) & Chr(10) & _
                   "Θέλετε να αποθηκεύσετε τις αλλαγές;", vbInformation + vbYesNo, "Αποθήκευση") = vbYes Then
                SaveChanges()
            Else
                Me.is_Dirty = False
                If Strings.Right(Me.Text, 3) = "(*)" Then Me.Text = Strings.Left(Me.Text, Me.Text.Length - 3)
            End If
        End If
        Dim sqlCmd As String
        Dim dt As DataTable
        ' Requires a current row; an empty group grid leaves CurrentRow as Nothing.
        Dim myTmSynd As String = dgvTmSynd.CurrentRow.Cells("Τμήμα/Συνδιδασκαλία").Value
        Dim Subject As String = dgvTmSynd.CurrentRow.Cells("Μάθημα").Value
        ' RIGHT JOIN keeps students with no choices, so class members still appear. The LEFT JOIN
        ' to tblPO, filtered by subject, leaves POId, grade and comment NULL for students without
        ' a record; SaveChanges uses that to choose INSERT over UPDATE.
        sqlCmd = "SELECT DISTINCT POId, Students.StudentID, '" & Replace(Subject, "'", "''") & "' AS Μάθημα, PODate, AM, LastName AS Επίθετο, FirstName AS Όνομα, Class AS Τμήμα, POGrade AS Βαθμολογία, POComments AS Παρατήρηση " & _
            "FROM StudentChoices " & _
            "RIGHT JOIN Students on Students.StudentID=StudentChoices.StudentID " & _
            "Left JOIN (SELECT * FROM tblPO WHERE POSubject='" & Replace(Subject, "'", "''") & "') B on Students.StudentID=POStudentID " & _
           "WHERE (Choice='" & Replace(myTmSynd, "'", "''") & "' or class='" & Replace(myTmSynd, "'", "''") & "') " & _
            "ORDER BY LastName, FirstName, AM"
        dt = RunSqlAccessR(sqlCmd, -10, 0)
        dgvStGC.DataSource = dt
        ' These columns are hidden but stay in the DataTable, because SaveChanges reads POId,
        ' StudentID and Μάθημα from the changed rows.
        dgvStGC.Columns("StudentID").Visible = False
        dgvStGC.Columns("POId").Visible = False
        dgvStGC.Columns("Μάθημα").Visible = False
        dgvStGC.Columns("PODate").Visible = False
        Dim tbl As DataTable = dgvStGC.DataSource
        ' Flags records whose PODate is more than two months before the server date, compared
        ' against a yyyy/MM/dd string. Rows with a NULL PODate do not match.
        Dim chtFilter = "PODate<'" & GetDateTimeFromSQLServer.AddMonths(-2).ToString("yyyy/MM/dd", System.Globalization.CultureInfo.InvariantCulture) & "'"
        lblOldEntries.Visible = tbl.Select(chtFilter).Count > 0
        For Each column As DataGridViewColumn In dgvStGC.Columns
            ' Only the grade and comment columns stay editable.
            If column.Name <> ("Βαθμολογία") And column.Name <> ("Παρατήρηση") And column.Name <> "" Then column.ReadOnly = True
        Next
        dgvStGC.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        'Εδώ αλλάζω το παράθυρο στήλης βαθμολογίας και παρατήρησης από Form σε DataGridComboBoxColumn
        If dgvStGC.Columns.Contains("Βαθμολογία") Then
            dgvStGC.Columns.Remove("Βαθμολογία")
            Dim ComboBoxColumn = New DataGridViewComboBoxColumn()
            'Η ομαδοποίηση της δωδεκάβαθμης τα τελευταία χρόνια αλλάζει συνεχώς έτσι θα διαλέξω την διαμόρφωση που ισχύει τώρα.
            sqlCmd = "SELECT SchoolType FROM Settings"
            dt = RunSqlAccessR(sqlCmd, -10, 0)
            Dim grChoiceNo As Integer = 2
            sqlCmd = "SELECT PO_GradeChoices_Key FROM Settings"
            dt = RunSqlAccessR(sqlCmd, -10, 0)
            ' Uses the same lookup and default as LoadData. Unlike the labels, entries with an
            ' empty value are also added as items here.
            If Not (IsDBNull(dt.Rows(0)("PO_GradeChoices_Key"))) Then grChoiceNo = dt.Rows(0)("PO_GradeChoices_Key")
            With ComboBoxColumn
                .Width = 150
                For Each outerkvp As KeyValuePair(Of Integer, Dictionary(Of String, String)) In PO_GradeChoices
                    If outerkvp.Key = grChoiceNo Then
                        For Each innerkvp As KeyValuePair(Of String, String) In outerkvp.Value
                            .Items.Add(innerkvp.Value)
                        Next
                    End If
                Next
                .DataPropertyName = "Βαθμολογία"
                .HeaderText = "Βαθμολογία"
            End With
            dgvStGC.Columns.Add(ComboBoxColumn)
        End If
        If dgvStGC.Columns.Contains("Παρατήρηση") Then
            dgvStGC.Columns.Remove("Παρατήρηση")
            Dim ComboBoxColumn = New DataGridViewComboBoxColumn()
            With ComboBoxColumn
                .Width = 150
                ' The blank item lets the teacher clear a comment; clearing both the comment and
                ' the grade deletes the record on save.
                .Items.Add("")
                .Items.Add("Π01: ΚΑΤΑΒΑΛΛΕΙ ΠΟΛΛΗ ΠΡΟΣΠΑΘΕΙΑ")
                .Items.Add("Π02: ΚΑΤΑΒΑΛΛΕΙ ΙΚΑΝΟΠΟΙΗΤΙΚΗ ΠΡΟΣΠΑΘΕΙΑ")
                .Items.Add("Π03: ΧΡΕΙΑΖΕΤΑΙ ΜΕΓΑΛΥΤΕΡΗ ΠΡΟΣΠΑΘΕΙΑ")
                .Items.Add("Π04: ΔΕΙΧΝΕΙ ΒΕΛΤΙΩΣΗ ΣΤΗΝ ΕΠΙΔΟΣΗ")
                .Items.Add("Π05: ΔΕΙΧΝΕΙ ΚΑΜΨΗ ΣΤΗΝ ΕΠΙΔΟΣΗ")
                .Items.Add("Π06:ΧΡΕΙΑΖΕΤΑΙ ΜΕΓΑΛΥΤΕΡΟ ΕΝΔΙΑΦΕΡΟΝ ΚΑΙ ΣΥΜΜΕΤΟΧΗ ΣΤΟ ΜΑΘΗΜΑ")
                .Items.Add("Π07:ΑΠΑΙΤΕΙΤΑΙ ΚΑΛΥΤΕΡΗ ΠΡΟΕΤΟΙΜΑΣΙΑ ΣΤΟ ΣΠΙΤΙ")
                .Items.Add("Π08:ΣΕ ΣΥΓΚΡΙΣΗ ΜΕ ΤΗΝ ΕΠΙΔΟΣΗ ΤΟΥ ΣΤΑ ΠΡΟΦΟΡΙΚΑ Η ΕΠΙΔΟΣΗ ΤΟΥ ΣΤΗ ΓΡΑΠΤΗ ΕΞΕΤΑΣΗ ΣΥΝΗΘΩΣ ΕΙΝΑΙ ΜΕΙΩΜΕΝΗ")
                .Items.Add("Π09: ΧΡΕΙΑΖΕΤΑΙ ΒΕΛΤΙΩΣΗ ΣΤΗ ΣΥΜΠΕΡΙΦΟΡΑ")
                .Items.Add("Π10: ΔΕ ΦΕΡΝΕΙ ΣΤΟΛΗ ΓΥΜΝΑΣΤΙΚΗΣ, ΑΠΑΡΑΙΤΗΤΑ ΟΡΓΑΝΑ Κ.Τ.Λ.")
                .DataPropertyName = "Παρατήρηση"
                .HeaderText = "Παρατήρηση"
            End With
            dgvStGC.Columns.Add(ComboBoxColumn)
        End If
        dgvStGC.Columns("AM").Width = 50
        dgvStGC.Columns("Τμήμα").Width = 60
        Me.Cursor = Cursors.Default
    End Sub

    'Εδώ αποθηκεύω τις αλλαγές για να γίνουν Insert, Update ή Delete.
    Private Sub CmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        ' Forcing the flag stops SaveChanges from rejecting the click as "no changes". After a
        ' completed save the flag is false again, so the form stays open. It closes only when
        ' SaveChanges exits early with the flag still set, for example when dgvStGC has no data
        ' source.
        is_Dirty = True
        SaveChanges()
        If is_Dirty Then
            is_Dirty = False
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Requires is_Dirty and a bound dgvStGC. It writes each changed row, refreshes the dates of
    ''' all filled records, then reloads the current group.
    ''' </summary>
    Private Sub SaveChanges()
        If Not is_Dirty Then
            MsgBox("Δεν υπάρχουν αλλαγές που να χρειάζονται αποθήκευση." & _
                   Chr(13) & Chr(10) _
                    & "Η αποθήκευση ακυρώθηκε.", MsgBoxStyle.Information, "Αποθήκευση")
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor

        If IsNothing(dgvStGC.DataSource) Then
            MsgBox("Δεν υπάρχουν αρκετά δεδομένα για να προχωρήσει η αποθήκευση", vbInformation, "Αδύνατη αποθήκευση")
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        ' GetChanges returns Nothing when no row was edited; that case skips to the date refresh
        ' below.
        Dim tblChanges As DataTable = CType(dgvStGC.DataSource, DataTable).GetChanges
        Dim sqlCmd As String
        If Not IsNothing(tblChanges) Then
            For Each row As DataRow In tblChanges.Rows
                If Not IsDBNull(row("Βαθμολογία")) Then
                    ' Normalises a value equal to the header text, or an empty string, to NULL, so
                    ' a cleared cell counts as empty in the checks below.
                    If row("Βαθμολογία") = "Βαθμολογία" Then row("Βαθμολογία") = ""
                    If row("Βαθμολογία") = "" Then row("Βαθμολογία") = Nothing
                End If
                If Not IsDBNull(row("Παρατήρηση")) Then
                    If row("Παρατήρηση") = "Παρατήρηση" Then row("Παρατήρηση") = ""
                    If row("Παρατήρηση") = "" Then row("Παρατήρηση") = Nothing
                End If
                Dim mySubject As String = row("Μάθημα")
                ' If a record exists it is deleted when both fields are empty and updated
                ' otherwise. If no record exists, a row is inserted only when at least one field
                ' is filled. For example, a grade with no comment inserts POComments as '',
                ' because Convert.ToString of DBNull gives an empty string.
                If Not IsDBNull(row("POId")) Then
                    'Υπάρχον Record προς Update ή Delete.
                    If IsDBNull(row("Βαθμολογία")) And IsDBNull(row("Παρατήρηση")) Then
                        'Ο καθηγητής άφησε και την παρατήρηση και τον βαθμό κενά, οπότε σβήνουμε το Record.
                        sqlCmd = "DELETE FROM tblPO " & _
                        " WHERE POId = " & row("POId") & ";"
                    Else
                        sqlCmd = "UPDATE tblPO" & _
                         " SET POGrade = '" & Replace(Convert.ToString(row("Βαθμολογία")), "'", "''") & "'" & _
                         ", POComments = '" & Replace(Convert.ToString(row("Παρατήρηση")), "'", "''") & "'" & _
                         ", PODate = '" & (GetDateTimeFromSQLServer.ToString("yyyy/MM/dd")) & "'" & _
                         " WHERE POId = " & row("POId") & ";"
                    End If
                    RunSqlAccessR(sqlCmd, -10, 0)
                Else
                    'Νέο record για insert
                    If Not IsDBNull(row("Βαθμολογία")) Or Not IsDBNull(row("Παρατήρηση")) Then
                        sqlCmd = "INSERT INTO tblPO " & _
                        "(POTeacherName, POStudentID, POGrade, POComments, POSubject, PODate) " & _
                        "VALUES ('" & Replace(TeacherName, "'", "''") & "'," & row("StudentID") & ",'" & _
                        Replace(Convert.ToString(row("Βαθμολογία")), "'", "''") & "', '" & Replace(Convert.ToString(row("Παρατήρηση")), "'", "''") & "', '" & Replace(mySubject, "'", "''") & "', '" & GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") & "');"
                        RunSqlAccessR(sqlCmd, -10, 0)
                    End If
                End If
            Next
        Else
            'tblChanges contained no changes =False
            is_Dirty = False 'Re-Set dirty flag with no changes committed
        End If
        'Επικαιροποιώ την ημερομηνία σε όλες τις γεμάτες εγγραφές.
        Dim FilledRows() As DataRow = CType(dgvStGC.DataSource, DataTable).Select("POid<>0")
        If FilledRows.Count > 0 Then
            ' Array sized to the row count; Join turns ids 3, 7 and 9 into "3,7,9" for the IN
            ' list.
            Dim toUpdIds(FilledRows.Count - 1) As String
            For i As Integer = 0 To FilledRows.Count - 1
                toUpdIds(i) = FilledRows(i)("POId")
            Next
            sqlCmd = "UPDATE tblPO" & _
                     " SET PODate = '" & (GetDateTimeFromSQLServer.ToString("yyyy/MM/dd")) & "'" & _
                     " WHERE POId IN (" & Join(toUpdIds, ",") & ");"
            RunSqlAccessR(sqlCmd, -10, 0)
            lblOldEntries.Visible = False
        End If
        Me.Cursor = Cursors.Default
        ' Shown whether or not any statement ran.
        MsgBox("Οι αλλαγές αποθηκεύτηκαν με επιτυχία.", MsgBoxStyle.Information, "Αποθήκευση")
        'Επαναφορά σήμανσης αλλαγών.
        is_Dirty = False
        If Strings.Right(Me.Text, 3) = "(*)" Then Me.Text = Strings.Left(Me.Text, Me.Text.Length - 3)
        ' Reloads from the database so new POIds appear and the DataTable starts with no pending
        ' changes; the flag is already clear, so no prompt appears.
        DgvTmSynd_SelectionChanged(dgvTmSynd, Nothing)
    End Sub

End Class
