' Lets a user view and edit the activity categories table in one grid, then writes the changes
' back as SQL statements. LoadMain reads the table into a DataTable bound to the grid. Edits,
' single deletions and bulk deletions only change that DataTable's row states until SaveMain turns
' the deleted, modified and added rows into DELETE, UPDATE and INSERT statements. Save and the
' close prompt both rely on those row states, and Save reloads afterwards so the states start
' fresh. An empty table, or the reset button, clears the database table, resets its identity seed
' and can refill it with a fixed default list.
Imports System.ComponentModel
Public Class FrmActivities_Categories
    ''' <summary>
    ''' dgvMain_DataSource is the table bound to dgvMain. Its row states are what SaveMain writes
    ''' and CheckIfSaveMainNeeded tests, and LoadMain replaces it with a new table on every load.
    ''' </summary>
    Dim dgvMain_DataSource, dgvSub_DataSource As DataTable

    Private Sub FrmActivities_Categories_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Only a privilege value of 0 makes the bulk delete and reset buttons visible here; for
        ' any other value they keep whatever visibility they already had.
        If UserPrivilages() = 0 Then
            Me.cmdDeleteAll.Visible = True
            Me.cmdReset.Visible = True
        End If

        LoadStartScreen()
    End Sub

    Private Sub LoadStartScreen()
        LoadMain()
    End Sub

    Private Sub LoadMain()
        dgvMain_DataSource = New DataTable

        ' The aliases become both the DataTable column names and the grid headers. SaveMain looks
        ' up columns by these same alias strings, so renaming an alias here means changing it
        ' there too. Rows are sorted by category, then subcategory, then activity name.
        Dim sqlstmt As String = "SELECT Activities_CategoryID AS ID, Activity_MainName AS [Κύρια Κατηγορία], Activity_SecondaryName AS Υποκατηγορία, Activity_ThirdName AS [Όνομα Δραστηριότητας], ddkGrade AS [Μονάδες Δ.Δ.Κ.] FROM Activities_Categories ORDER BY [Κύρια Κατηγορία], Υποκατηγορία, [Όνομα Δραστηριότητας]"
        Me.dgvMain_DataSource = RunSqlAccessR(sqlstmt, -10, 0)
        Me.dgvMain.DataSource = Me.dgvMain_DataSource
        ' An empty result still triggers a full DELETE and an identity reseed, so the next
        ' inserted rows are numbered from the reseeded value rather than continuing after old IDs.
        If Me.dgvMain_DataSource.Rows.Count = 0 Then
            sqlstmt = "DELETE FROM Activities_Categories"
            RunSqlAccessR(sqlstmt, -10, 0)
            sqlstmt = "DBCC CHECKIDENT(Activities_Categories, RESEED, 0);"
            RunSqlAccessR(sqlstmt, -10, 0)
            ' Declining leaves the grid bound to the empty table. Accepting inserts the defaults
            ' and calls LoadMain again, which does not prompt again once the insert has added
            ' rows. The outer call then also styles the columns of the newly bound table.
            Dim chk As MsgBoxResult = MsgBox("Θέλετε να καταχωρηθούν αυτόματα δεδομένα;", CType(MsgBoxStyle.YesNo + MsgBoxStyle.Critical, MsgBoxStyle), "Δεδομένα")
            If chk = MsgBoxResult.Yes Then
                FillActivitiesWithData()
                LoadMain()
            End If
        End If
        ' The ID column is fixed at 50 pixels and read-only, so the ID that SaveMain uses in its
        ' WHERE clauses cannot be edited in the grid. Every other column shares the remaining
        ' width.
        For Each column As DataGridViewColumn In Me.dgvMain.Columns
            If column.Name = "ID" Then
                column.Width = 50
                column.ReadOnly = True
            Else
                column.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End If
        Next
    End Sub
    ''' <summary>
    ''' Inserts the default category list in a single multi-row INSERT without IDs, so the database
    ''' assigns them. Every ddkGrade value is sent as a quoted text literal, and some hold
    ''' comma-separated lists such as '1,2,3' rather than one number. It is called after a wipe in
    ''' LoadMain and CmdReset_Click. Nothing here stops it from adding the list again to a table
    ''' that still has rows.
    ''' </summary>
    Public Sub FillActivitiesWithData()
        Dim sqlstmt As String

        sqlstmt = "INSERT INTO Activities_Categories (Activity_MainName, Activity_SecondaryName, Activity_ThirdName, ddkGrade) VALUES ('Άλλη δραστηριότητα', 'Άλλη δραστηριότητα', 'Άλλη δραστηριότητα', '0'), ('Α. ΓΕΝΙΚΕΣ ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ TOY ΣΧΟΛΕΙΟY', '1. Εκδόσεις', 'Εργασία που έχει υποβληθεί για δημοσίευση', '1'), ('Α. ΓΕΝΙΚΕΣ ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ TOY ΣΧΟΛΕΙΟY', '1. Εκδόσεις', 'Εργασία που έχει δημοσιευθεί στο περιοδικό/εφημερίδα του σχολείου', '2'), ('Α. ΓΕΝΙΚΕΣ ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ TOY ΣΧΟΛΕΙΟY', '2. Μαθητικά Συμβούλια', 'Συμμετοχή στο Μ.Σ. του τμήματος', '1,2'), ('Α. ΓΕΝΙΚΕΣ ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ TOY ΣΧΟΛΕΙΟY', '2. Μαθητικά Συμβούλια', 'Συμμετοχή  στο Κ.Μ.Σ.', '2'), ('Α. ΓΕΝΙΚΕΣ ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ TOY ΣΧΟΛΕΙΟY', '2. Μαθητικά Συμβούλια', 'Συμμετοχή στην Ε.Σ.Ε.Μ./Π.Σ.Ε.Μ.', '1'), ('Α. ΓΕΝΙΚΕΣ ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ TOY ΣΧΟΛΕΙΟY', '3. Όμιλοι', 'Συμμετοχή σε Όμιλο', '1'), ('Α. ΓΕΝΙΚΕΣ ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ TOY ΣΧΟΛΕΙΟY', '3. Όμιλοι', 'Εργασία στο πλαίσιο Ομίλου', '1'), ('Α. ΓΕΝΙΚΕΣ ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ TOY ΣΧΟΛΕΙΟY', '4. Θέατρο', 'Πρωταγωνιστικός ρόλος', '3'), ('Α. ΓΕΝΙΚΕΣ ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ TOY ΣΧΟΛΕΙΟY', '4. Θέατρο', 'Βασικός ρόλος', '2'), ('Α. ΓΕΝΙΚΕΣ ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ TOY ΣΧΟΛΕΙΟY', '4. Θέατρο', 'Βοηθητικός ρόλος', '1'), ('Α. ΓΕΝΙΚΕΣ ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ TOY ΣΧΟΛΕΙΟY', '4. Θέατρο', 'Σκηνογράφος', '1,2'), ('Α. ΓΕΝΙΚΕΣ ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ TOY ΣΧΟΛΕΙΟY', '5. Συμμετοχή στην παρέλαση / Μπάντα', 'Συμμετοχή στην παρέλαση / Μπάντα', '1'), ('Α. ΓΕΝΙΚΕΣ ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ TOY ΣΧΟΛΕΙΟY', '6. Εκπροσώπηση  του Σχολείου σε Επετειακές εκδηλώσεις/ δοξολογίες', 'Εκπροσώπηση  του Σχολείου σε Επετειακές εκδηλώσεις/ δοξολογίες', '1'), ('Α. ΓΕΝΙΚΕΣ ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ TOY ΣΧΟΛΕΙΟY', '7. Ερευνητικές εργασίες', 'Ερευνητικές εργασίες','1,2,3'), ('Α. ΓΕΝΙΚΕΣ ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ TOY ΣΧΟΛΕΙΟY', '8. Πολιτιστική δράση στην τοπική και ευρύτερη Κοινότητα (Συμμετοχή του Σχολείου σε εκδηλώσεις της Κοινότητας)', 'Πολιτιστική δράση στην τοπική και ευρύτερη Κοινότητα', '1'), ('Α. ΓΕΝΙΚΕΣ ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ TOY ΣΧΟΛΕΙΟY', '9. Άλλες Δράσεις', 'Βουλή των Εφήβων', '1,2,3'), ('Β. ΠΡΟΓΡΑΜΜΑΤΑ ΕΥΡΩΠΑΪΚΑ/ΠΕΡΙΒΑΛΛΟΝΤΙΚΑ / ΑΛΛΑ', '1. Ευρωπαϊκά Προγράμματα', 'Erasmus', '1,2,3'), ('Β. ΠΡΟΓΡΑΜΜΑΤΑ ΕΥΡΩΠΑΪΚΑ/ΠΕΡΙΒΑΛΛΟΝΤΙΚΑ / ΑΛΛΑ', '1. Ευρωπαϊκά Προγράμματα', 'e – Twinning', '1,2,3'), ('Β. ΠΡΟΓΡΑΜΜΑΤΑ ΕΥΡΩΠΑΪΚΑ/ΠΕΡΙΒΑΛΛΟΝΤΙΚΑ / ΑΛΛΑ', '2. Περιβαλλοντικά Προγράμματα', 'Globe', '1,2'), ('Β. ΠΡΟΓΡΑΜΜΑΤΑ ΕΥΡΩΠΑΪΚΑ/ΠΕΡΙΒΑΛΛΟΝΤΙΚΑ / ΑΛΛΑ', '2. Περιβαλλοντικά Προγράμματα', 'SEMEP', '1,2'), ('Β. ΠΡΟΓΡΑΜΜΑΤΑ ΕΥΡΩΠΑΪΚΑ/ΠΕΡΙΒΑΛΛΟΝΤΙΚΑ / ΑΛΛΑ', '2. Περιβαλλοντικά Προγράμματα', 'Τηγανοκίνηση', '1,2'), ('Β. ΠΡΟΓΡΑΜΜΑΤΑ ΕΥΡΩΠΑΪΚΑ/ΠΕΡΙΒΑΛΛΟΝΤΙΚΑ / ΑΛΛΑ', '3. Άλλα Προγράμματα', 'Συνεργασίες μεταξύ σχολείων', '1,2'), ('Β. ΠΡΟΓΡΑΜΜΑΤΑ ΕΥΡΩΠΑΪΚΑ/ΠΕΡΙΒΑΛΛΟΝΤΙΚΑ / ΑΛΛΑ', '3. Άλλα Προγράμματα', 'Αδελφοποιήσεις', '1,2'), ('Γ. ΣΧΟΛΙΚΕΣ ΕΚΔΗΛΩΣΕΙΣ', '1. Χορωδία / Ορχήστρα', 'Συμμετοχή σε 1 εκδήλωση', '1'), ('Γ. ΣΧΟΛΙΚΕΣ ΕΚΔΗΛΩΣΕΙΣ', '1. Χορωδία / Ορχήστρα', 'Συμμετοχή σε 2 εκδηλώσεις', '2'), ('Γ. ΣΧΟΛΙΚΕΣ ΕΚΔΗΛΩΣΕΙΣ', '1. Χορωδία / Ορχήστρα', 'Συμμετοχή σε περισσότερες από 2 εκδηλώσεις', '3,4'), ('Γ. ΣΧΟΛΙΚΕΣ ΕΚΔΗΛΩΣΕΙΣ', '2. Χοροί', 'Χοροί', '1'), ('Γ. ΣΧΟΛΙΚΕΣ ΕΚΔΗΛΩΣΕΙΣ', '3. Ομιλίες, Απαγγελίες', 'Ομιλίες, Απαγγελίες', '1'), ('Γ. ΣΧΟΛΙΚΕΣ ΕΚΔΗΛΩΣΕΙΣ', '4. Άλλη συμμετοχή', 'Άλλη συμμετοχή', '1'), ('Δ. ΔΙΑΓΩΝΙΣΜΟΙ ΕΓΚΕΚΡΙΜΕΝΟΙ ΑΠΟ ΤΟ ΥΠΠ', '1. Συμμετοχή σε διαγωνισμούς', 'Απλή συμμετοχή σε διαγωνισμό', '1'), ('Δ. ΔΙΑΓΩΝΙΣΜΟΙ ΕΓΚΕΚΡΙΜΕΝΟΙ ΑΠΟ ΤΟ ΥΠΠ', '1. Συμμετοχή σε διαγωνισμούς', 'Συμμετοχή σε διαγωνισμό  με υποβολή εργασίας', '1,2,3'), ('Δ. ΔΙΑΓΩΝΙΣΜΟΙ ΕΓΚΕΚΡΙΜΕΝΟΙ ΑΠΟ ΤΟ ΥΠΠ', '2. Διάκριση σε Διαγωνισμούς', 'Ενδοσχολικός / Επαρχιακός - Έπαινος / Πρόκριση', '1'), ('Δ. ΔΙΑΓΩΝΙΣΜΟΙ ΕΓΚΕΚΡΙΜΕΝΟΙ ΑΠΟ ΤΟ ΥΠΠ', '2. Διάκριση σε Διαγωνισμούς', 'Ενδοσχολικός / Επαρχιακός - Βραβείο', '2'), ('Δ. ΔΙΑΓΩΝΙΣΜΟΙ ΕΓΚΕΚΡΙΜΕΝΟΙ ΑΠΟ ΤΟ ΥΠΠ', '2. Διάκριση σε Διαγωνισμούς', 'Παγκύπριος– Έπαινος', '1,2'), ('Δ. ΔΙΑΓΩΝΙΣΜΟΙ ΕΓΚΕΚΡΙΜΕΝΟΙ ΑΠΟ ΤΟ ΥΠΠ', '2. Διάκριση σε Διαγωνισμούς', 'Παγκύπριος – Βραβείο', '2,3'), ('Δ. ΔΙΑΓΩΝΙΣΜΟΙ ΕΓΚΕΚΡΙΜΕΝΟΙ ΑΠΟ ΤΟ ΥΠΠ', '2. Διάκριση σε Διαγωνισμούς', 'Πανελλήνιος / Πανευρωπαϊκός/ Διεθνής - Έπαινος', '1,2,3,4'), ('Δ. ΔΙΑΓΩΝΙΣΜΟΙ ΕΓΚΕΚΡΙΜΕΝΟΙ ΑΠΟ ΤΟ ΥΠΠ', '2. Διάκριση σε Διαγωνισμούς', 'Πανελλήνιος / Πανευρωπαϊκός / Διεθνής - Βραβείο', '2,3,4,5'), ('Ε. ΣΥΝΕΔΡΙΑ / ΗΜΕΡΙΔΕΣ', '1. Συμμετοχή σε Συνέδρια / Ημερίδες', 'Συμμετοχή σε Συνέδρια / Ημερίδες', '1'), ('Ε. ΣΥΝΕΔΡΙΑ / ΗΜΕΡΙΔΕΣ', '1. Συμμετοχή σε Συνέδρια / Ημερίδες με υποβολή εργασίας', 'Συμμετοχή σε Συνέδρια / Ημερίδες με υποβολή εργασίας', '2,3'), ('Ζ. ΑΘΛΗΤΙΚΕΣ ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ', '1. Συμμετοχή σε αθλητικές δραστηριότητες', 'Συμμετοχή σε Αθλητική ομάδα του σχολείου', '2'), ('Ζ. ΑΘΛΗΤΙΚΕΣ ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ', '1. Συμμετοχή σε αθλητικές δραστηριότητες', 'Συμμετοχή σε  Ημερίδα Στίβου του σχολείου', '1'), ('Ζ. ΑΘΛΗΤΙΚΕΣ ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ', '1. Συμμετοχή σε αθλητικές δραστηριότητες', 'Συμμετοχή σε αγώνες  (ομαδικά ή ατομικά) υπό την αιγίδα του Υ.Π.Π.', '1'), ('Ζ. ΑΘΛΗΤΙΚΕΣ ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ', '2. Διάκριση σε αγώνες', 'Επαρχιακοί αγώνες - Πρόκριση', '1'), ('Ζ. ΑΘΛΗΤΙΚΕΣ ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ', '2. Διάκριση σε αγώνες', 'Επαρχιακοί αγώνες - Μετάλλιο', '1'), ('Ζ. ΑΘΛΗΤΙΚΕΣ ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ', '2. Διάκριση σε αγώνες', 'Παγκύπριοι αγώνες - Πρόκριση σε τελικό', '1,2'), ('Ζ. ΑΘΛΗΤΙΚΕΣ ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ', '2. Διάκριση σε αγώνες', 'Παγκύπριοι αγώνες - Μετάλλιο', '2,3'), ('Ζ. ΑΘΛΗΤΙΚΕΣ ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ', '2. Διάκριση σε αγώνες', 'Πανελλήνιοι /Πανευρωπαϊκοί / Διεθνείς - Διάκριση', '1,2,3,4'), ('Ζ. ΑΘΛΗΤΙΚΕΣ ΔΡΑΣΤΗΡΙΟΤΗΤΕΣ', '2. Διάκριση σε αγώνες', 'Πανελλήνιοι /Πανευρωπαϊκοί / Διεθνείς - Μετάλλιο', '2,3,4,5'), ('Η. ΕΘΕΛΟΝΤΙΣΜΟΣ / ΠΡΟΣΦΟΡΑ ΥΠΗΡΕΣΙΩΝ', '1. Εθελοντική προσφορά στο σχολείο', 'μεταφορά καρεκλών', '1,2,3'), ('Η. ΕΘΕΛΟΝΤΙΣΜΟΣ / ΠΡΟΣΦΟΡΑ ΥΠΗΡΕΣΙΩΝ', '1. Εθελοντική προσφορά στο σχολείο', 'μικροφωνική εγκατάσταση', '1,2,3'), ('Η. ΕΘΕΛΟΝΤΙΣΜΟΣ / ΠΡΟΣΦΟΡΑ ΥΠΗΡΕΣΙΩΝ', '1. Εθελοντική προσφορά στο σχολείο', 'βάψιμο', '1,2,3'), ('Η. ΕΘΕΛΟΝΤΙΣΜΟΣ / ΠΡΟΣΦΟΡΑ ΥΠΗΡΕΣΙΩΝ', '1. Εθελοντική προσφορά στο σχολείο', 'σημαιοστολισμός', '1,2,3'), ('Η. ΕΘΕΛΟΝΤΙΣΜΟΣ / ΠΡΟΣΦΟΡΑ ΥΠΗΡΕΣΙΩΝ', '1. Εθελοντική προσφορά στο σχολείο', 'μεταφορά βιβλίων', '1,2,3'), ('Η. ΕΘΕΛΟΝΤΙΣΜΟΣ / ΠΡΟΣΦΟΡΑ ΥΠΗΡΕΣΙΩΝ', '1. Εθελοντική προσφορά στο σχολείο', 'κήπος', '1,2,3'), ('Η. ΕΘΕΛΟΝΤΙΣΜΟΣ / ΠΡΟΣΦΟΡΑ ΥΠΗΡΕΣΙΩΝ', '1. Εθελοντική προσφορά στο σχολείο', 'υπεύθυνος/η ανακοινώσεων / απουσιολογίου', '1,2,3'), ('Η. ΕΘΕΛΟΝΤΙΣΜΟΣ / ΠΡΟΣΦΟΡΑ ΥΠΗΡΕΣΙΩΝ', '2. Αιμοδοσία', 'Για κάθε προσφορά αίματος', '2'), ('Η. ΕΘΕΛΟΝΤΙΣΜΟΣ / ΠΡΟΣΦΟΡΑ ΥΠΗΡΕΣΙΩΝ', '2. Αιμοδοσία', 'Για κάθε συμμετοχή χωρίς προσφορά', '1'), ('Η. ΕΘΕΛΟΝΤΙΣΜΟΣ / ΠΡΟΣΦΟΡΑ ΥΠΗΡΕΣΙΩΝ', '3. Έρανοι υπό την αιγίδα του ΥΠΠ', 'Έρανοι υπό την αιγίδα του ΥΠΠ', '1'), ('Η. ΕΘΕΛΟΝΤΙΣΜΟΣ / ΠΡΟΣΦΟΡΑ ΥΠΗΡΕΣΙΩΝ', '4. Φιλανθρωπικές δραστηριότητες', 'Κατασκευές – Παζαράκια για την Πρόνοια του σχολείου', '1'), ('Η. ΕΘΕΛΟΝΤΙΣΜΟΣ / ΠΡΟΣΦΟΡΑ ΥΠΗΡΕΣΙΩΝ', '5. Άλλη προσφορά', 'Προσφορά εθελοντικής εργασίας σε κοινωνικές οργανώσεις , ιδρύματα, Κοινότητα μέσω του σχολείου', '1,2'), ('Θ. ΠΛΗΡΗΣ ΦΟΙΤΗΣΗ', '1. ΠΛΗΡΗΣ ΦΟΙΤΗΣΗ', 'ΠΛΗΡΗΣ ΦΟΙΤΗΣΗ', '2')"
        RunSqlAccessR(sqlstmt, -10, 0)

    End Sub

    ''' <summary>
    ''' Turns a cell value into text for a quoted SQL literal. Nothing and DBNull become an empty
    ''' string, and each single quote is doubled, so it's becomes it''s and stays inside the quotes.
    ''' </summary>
    Private Function SqlText(value As Object) As String
        If value Is Nothing OrElse IsDBNull(value) Then
            Return ""
        End If
        Return Replace(CStr(value), "'", "''")
    End Function

    ''' <summary>
    ''' Writes the grid's pending changes in three passes: deletes, then updates, then inserts, with
    ''' each row becoming its own statement. It does not call AcceptChanges, so the table keeps its
    ''' row states afterwards; the callers either reload or let the form close.
    ''' </summary>
    Private Sub SaveMain()
        Dim sqlSelect, sqlstmt As String
        Dim result As Integer
        ' GetChanges returns Nothing when no row has the requested state, hence the check before
        ' each loop.
        Dim dgvMain_TableChanges As DataTable = dgvMain_DataSource.GetChanges(DataRowState.Deleted)
        If Not IsNothing(dgvMain_TableChanges) Then
            For Each MyDr As DataRow In dgvMain_TableChanges.Rows
                ' The current values of a deleted row cannot be read, so the ID comes from the
                ' row's Original version.
                sqlSelect = "DELETE FROM Activities_Categories WHERE Activities_CategoryID = '" & MyDr("ID", DataRowVersion.Original) & "'"
                RunSqlAccessR(sqlSelect, result, 0)
            Next
        End If

        dgvMain_TableChanges = dgvMain_DataSource.GetChanges(DataRowState.Modified)
        If Not IsNothing(dgvMain_TableChanges) Then
            For Each MyDr As DataRow In dgvMain_TableChanges.Rows
                ' Updates match on the row's ID, which is read-only in the grid and so still
                ' points at the stored row.
                sqlSelect = "UPDATE Activities_Categories SET Activity_MainName='" & SqlText(MyDr("Κύρια Κατηγορία")) & "', Activity_SecondaryName='" & SqlText(MyDr("Υποκατηγορία")) & "', Activity_ThirdName='" & SqlText(MyDr("Όνομα Δραστηριότητας")) & "', ddkGrade='" & SqlText(MyDr("Μονάδες Δ.Δ.Κ.")) & "' WHERE Activities_CategoryID = '" & MyDr("ID") & "'"
                RunSqlAccessR(sqlSelect, result, 0)
            Next
        End If

        dgvMain_TableChanges = dgvMain_DataSource.GetChanges(DataRowState.Added)
        If Not IsNothing(dgvMain_TableChanges) Then
            For Each MyDr As DataRow In dgvMain_TableChanges.Rows
                ' The ID column is left out, so the database assigns the ID; the reload after Save
                ' then brings it into the grid.
                sqlSelect = "INSERT INTO Activities_Categories (Activity_MainName, Activity_SecondaryName, Activity_ThirdName, ddkGrade) VALUES ('" & SqlText(MyDr("Κύρια Κατηγορία")) & "', '" & SqlText(MyDr("Υποκατηγορία")) & "', '" & SqlText(MyDr("Όνομα Δραστηριότητας")) & "', '" & SqlText(MyDr("Μονάδες Δ.Δ.Κ.")) & "')"
                RunSqlAccessR(sqlSelect, result, 0)
            Next
        End If

    End Sub

    Private Sub BtnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' The reload picks up the new IDs and starts a clean table. Without it a second save would
        ' send the same inserts, updates and deletes again. Leaving the current row first pushes
        ' its pending edit into the table.
        Me.dgvMain.EndEdit()
        Me.dgvMain.CurrentCell = Nothing
        SaveMain()
        LoadMain()
    End Sub

    Private Sub BtnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim chk As MsgBoxResult = MsgBox("Σίγουρα θέλετε να προχωρήσετε με τη διαγραφή;", CType(MsgBoxStyle.YesNo + MsgBoxStyle.Critical, MsgBoxStyle), "Διαγραφή")
        If chk = MsgBoxResult.Yes Then
            ' CurrentRow can be Nothing or the empty new-row placeholder, which has no row to
            ' delete. Deleting only marks the row deleted in the table; the database changes on
            ' save.
            If IsNothing(Me.dgvMain.CurrentRow) = False AndAlso Me.dgvMain.CurrentRow.IsNewRow = False Then
                CType(Me.dgvMain.CurrentRow.DataBoundItem, DataRowView).Delete()
            End If
        Else
            ' Answering No only reports the cancellation; no row is marked.
            MsgBox("Η διαγραφή ακυρώθηκε.", MsgBoxStyle.Information, "Διαγραφή")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Returns True as soon as any deleted, modified or added row is found, and False otherwise,
    ''' including before any table has been loaded. The return type is Object, which is why the
    ''' Closing handler converts the result to Boolean.
    ''' </summary>
    Private Function CheckIfSaveMainNeeded()
        If IsNothing(dgvMain_DataSource) = False Then
            Dim dgvSub_TableChanges As DataTable = dgvMain_DataSource.GetChanges(DataRowState.Deleted)
            If IsNothing(dgvSub_TableChanges) = False Then
                ' The loop body runs only if the changes table has at least one row, so the loop
                ' works as a non-empty test.
                For Each MyDr As DataRow In dgvSub_TableChanges.Rows
                    Return True
                Next
            End If
            dgvSub_TableChanges = dgvMain_DataSource.GetChanges(DataRowState.Modified)
            If IsNothing(dgvSub_TableChanges) = False Then
                For Each MyDr As DataRow In dgvSub_TableChanges.Rows
                    Return True
                Next
            End If
            dgvSub_TableChanges = dgvMain_DataSource.GetChanges(DataRowState.Added)
            If IsNothing(dgvSub_TableChanges) = False Then
                For Each MyDr As DataRow In dgvSub_TableChanges.Rows
                    Return True
                Next
            End If
        End If
        Return False
    End Function

    Private Sub FrmActivities_Categories_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Moving focus off the grid and leaving the current row push any pending edit into the
        ' table before the check; an untouched new row is dropped, not added.
        Me.btnSave.Focus()
        Me.dgvMain.EndEdit()
        Me.dgvMain.CurrentCell = Nothing
        ' Nothing here sets e.Cancel, so the form closes in every case. Answering Yes saves first,
        ' answering No discards the pending changes, and with no changes there is no prompt.
        If CType(CheckIfSaveMainNeeded(), Boolean) = True Then
            Dim chk As MsgBoxResult = MsgBox("Υπάρχουν αλλαγές που δεν έχουν αποθηκευτεί.Θέλετε να αποθηκεύσετε τις αλλαγές;", CType(MsgBoxStyle.YesNo + MsgBoxStyle.Critical, MsgBoxStyle), "Διαγραφή")
            If chk = MsgBoxResult.Yes Then
                ' Only SaveMain runs here, with no reload, since the form is about to close.
                SaveMain()
                Exit Sub
            End If
        End If
    End Sub

    Private Sub CmdDeleteAll_Click(sender As Object, e As EventArgs) Handles cmdDeleteAll.Click
        Dim chk As MsgBoxResult = MsgBox("Σίγουρα θέλετε να προχωρήσετε με τη διαγραφή;", CType(MsgBoxStyle.YesNo + MsgBoxStyle.Critical, MsgBoxStyle), "Διαγραφή")
        If chk = MsgBoxResult.Yes Then
            ' Stops at one row because the last row is the new-row placeholder, which has no row
            ' to delete. Like single deletion, this only marks rows until Save is pressed.
            Do While Me.dgvMain.RowCount > 1
                ' Row 0 is deleted each time because a deleted row drops out of the grid's view.
                ' The next row moves to the top and RowCount falls, until only the placeholder
                ' remains.
                CType(Me.dgvMain.Rows(0).DataBoundItem, DataRowView).Delete()
            Loop
        Else
            MsgBox("Η διαγραφή ακυρώθηκε.", MsgBoxStyle.Information, "Διαγραφή")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other delete buttons, this acts on the database at once: it empties the table,
    ''' resets its identity seed, inserts the defaults and reloads. The reload drops any unsaved
    ''' grid edits without writing them.
    ''' </summary>
    Private Sub CmdReset_Click(sender As Object, e As EventArgs) Handles cmdReset.Click
        Dim chk As MsgBoxResult = MsgBox("Σίγουρα θέλετε να προχωρήσετε με την επαναφορά των αρχικών κατηγοριών;", CType(MsgBoxStyle.YesNo + MsgBoxStyle.Critical, MsgBoxStyle), "Επαναφορά")
        If chk = MsgBoxResult.Yes Then
            Dim sqlstmt As String = "DELETE FROM Activities_Categories"
            RunSqlAccessR(sqlstmt, -10, 0)
            ' Resetting the identity seed after the DELETE means the refilled defaults get IDs
            ' counted from the reseeded value instead of after the removed rows.
            sqlstmt = "DBCC CHECKIDENT(Activities_Categories, RESEED, 0);"
            RunSqlAccessR(sqlstmt, -10, 0)
            FillActivitiesWithData()
            LoadMain()
        Else
            MsgBox("Η επαναφορά ακυρώθηκε.", MsgBoxStyle.Information, "Επαναφορά")
            Exit Sub
        End If
    End Sub
End Class
