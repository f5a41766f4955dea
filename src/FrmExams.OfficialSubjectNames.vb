' Lets the user edit an official code, name, school type and exam type for each timetable exam
' subject in a grid, and save them to tblExams_SubjectOfficialName. It also opens an SMS dialog
' for the listed students and handles selection in the totals grid. Showing the tab loads the
' shared OfficialExamsSubjects table, and AcceptChanges then marks every row as Unchanged, so
' GetChanges later returns only the user's edits. btnLoadDefaults rebuilds that table without
' accepting, so all of its rows count as Added. Saving writes deletes, then additions, then
' modifications, and reloads the table. Hiding the tab offers to save whatever is still pending.
Imports System.Security.Cryptography
Imports System.Data.Odbc
Imports System.Drawing.Printing

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

#Region "Definitions"


#Region "Official Exams Subjects"

#End Region


#End Region


    ''' <summary>
    ''' VisibleChanged fires both when the page is shown and when it is hidden. GetChanges returns
    ''' Nothing when no row is in the given state, which is why each result is tested with IsNothing
    ''' before the prompt.
    ''' </summary>
    Private Sub TabPage24_VisibleChanged(sender As Object, e As EventArgs) Handles TabPage24.VisibleChanged
        If TabPage24.Visible = True Then
            Cursor = Cursors.WaitCursor
            LoaddgvOfficialExamsSubjects()
            Cursor = Cursors.Default
        Else
            If Not IsNothing(OfficialExamsSubjects) Then
                Dim deletedRowsACC As DataTable = OfficialExamsSubjects.GetChanges(DataRowState.Deleted)
                Dim newRowsACC As DataTable = OfficialExamsSubjects.GetChanges(DataRowState.Added)
                Dim modifiedRowsACC As DataTable = OfficialExamsSubjects.GetChanges(DataRowState.Modified)
                If Not IsNothing(deletedRowsACC) Or Not IsNothing(newRowsACC) Or Not IsNothing(modifiedRowsACC) Then
                    Dim answer As Integer = MsgBox("Υπάρχουν αλλαγές που δεν έχετε αποθηκεύσει." & vbCrLf & "Θέλετε να αποθηκεύσετε τις αλλαγές;", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Αποθήκευση")
                    ' The save handler is called directly with Nothing for sender and e, and it
                    ' does not read either argument.
                    If answer = MsgBoxResult.Yes Then btnSaveOfficialSubjects_Click(Nothing, Nothing)
                End If
            End If
        End If


    End Sub
    Private Sub LoaddgvOfficialExamsSubjects()
        Cursor = Cursors.WaitCursor
        ' Each load replaces the shared table, so any unsaved edits are discarded. The Greek
        ' column names match the SQL aliases below, and the save and delete handlers read cells by
        ' these names.
        OfficialExamsSubjects = New DataTable
        OfficialExamsSubjects.Columns.Add("tblExams_SubjectOfficialNameID", Type.GetType("System.Int32"))
        OfficialExamsSubjects.Columns.Add("Τύπος Σχολείου", Type.GetType("System.Int32"))
        OfficialExamsSubjects.Columns.Add("Μάθημα", Type.GetType("System.String"))
        OfficialExamsSubjects.Columns.Add("Κωδικός", Type.GetType("System.String"))
        OfficialExamsSubjects.Columns.Add("Ονομασία", Type.GetType("System.String"))
        OfficialExamsSubjects.Columns.Add("Τύπος Εξέτασης", Type.GetType("System.Int32"))
        ' The RIGHT JOIN keeps every timetable subject, even one with no stored official row. Such
        ' a row gets ID -1, school and exam type -1, and empty code and name. The save handler
        ' uses ID -1 to decide that a modified row must be inserted rather than updated.
        Dim sql As String = "SELECT ISNULL(tblExams_SubjectOfficialNameID,-1) AS tblExams_SubjectOfficialNameID, ISNULL(SchoolType,-1) AS [Τύπος Σχολείου], tblExams_TimeTable.ExamsSubject AS Μάθημα, ISNULL(SubjectCode,'') AS Κωδικός, ISNULL(SubjectOfficial,'') AS Ονομασία, ISNULL(ExamType,-1) AS [Τύπος Εξέτασης] " &
                            "FROM tblExams_SubjectOfficialName RIGHT JOIN [tblExams_TimeTable] " &
                                "ON tblExams_TimeTable.ExamsSubject=tblExams_SubjectOfficialName.ExamsSubject " &
                            "ORDER BY Μάθημα"
        Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)
        For Each tr As DataRow In dt.Rows
            Dim newRow As DataRow = OfficialExamsSubjects.NewRow
            newRow("tblExams_SubjectOfficialNameID") = tr("tblExams_SubjectOfficialNameID")
            newRow("Τύπος Σχολείου") = tr("Τύπος Σχολείου")
            newRow("Μάθημα") = tr("Μάθημα")
            newRow("Κωδικός") = tr("Κωδικός")
            newRow("Ονομασία") = tr("Ονομασία")
            ' An exam type is kept only when it is a key of MyModule.ExamTypes. Any other value
            ' becomes -1 before the combo column is attached.
            If MyModule.ExamTypes.ContainsKey(tr("Τύπος Εξέτασης")) Then newRow("Τύπος Εξέτασης") = tr("Τύπος Εξέτασης") Else newRow("Τύπος Εξέτασης") = -1
            OfficialExamsSubjects.Rows.Add(newRow)
        Next
        ' Without this call every loaded row would stay Added, and the save handler would treat
        ' each of them as new.
        OfficialExamsSubjects.AcceptChanges()
        dgvOfficialExamsSubjects.DataSource = OfficialExamsSubjects
        dgvOfficialExamsSubjects.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        ' The ID column is hidden but stays in the table, because the save handler needs its
        ' original value for DELETE and UPDATE.
        dgvOfficialExamsSubjects.Columns("tblExams_SubjectOfficialNameID").Visible = False
        ' Setting DataSource creates plain columns, so the two integer columns are swapped for
        ' combo columns each time the grid is bound.
        Call changedgvColumnToCombo(dgvOfficialExamsSubjects, "Τύπος Σχολείου", MyModule.SchoolTypes)
        Call changedgvColumnToCombo(dgvOfficialExamsSubjects, "Τύπος Εξέτασης", MyModule.ExamTypes)
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Builds the grid from the subjects students are enrolled in, rather than from stored rows.
    ''' The table is not accepted, so on save each row goes through the Added branch, which matches
    ''' on subject name.
    ''' </summary>
    Private Sub btnLoadDefaults_Click(sender As Object, e As EventArgs) Handles btnLoadDefaults.Click
        Cursor = Cursors.WaitCursor
        OfficialExamsSubjects = New DataTable
        OfficialExamsSubjects.Columns.Add("tblExams_SubjectOfficialNameID", Type.GetType("System.Int32"))
        OfficialExamsSubjects.Columns.Add("Τύπος Σχολείου", Type.GetType("System.Int32"))
        OfficialExamsSubjects.Columns.Add("Μάθημα", Type.GetType("System.String"))
        OfficialExamsSubjects.Columns.Add("Κωδικός", Type.GetType("System.String"))
        OfficialExamsSubjects.Columns.Add("Ονομασία", Type.GetType("System.String"))
        OfficialExamsSubjects.Columns.Add("Τύπος Εξέτασης", Type.GetType("System.Int32"))

        ' LEFT(Class,1) keeps only the first character of the class. DISTINCT therefore yields one
        ' row per subject and class letter, and a subject can appear more than once.
        Dim sql As String = "SELECT DISTINCT [ExamsSubject], LEFT(Class,1) AS Class FROM [tblExams_Students] JOIN Students ON Students.AM=tblExams_Students.AM ORDER BY Class, ExamsSubject"
        Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)
        For Each tr As DataRow In dt.Rows

            Dim newRow As DataRow = OfficialExamsSubjects.NewRow

            ' ID 0 is never read, because the Added branch of the save handler ignores the ID.
            newRow("tblExams_SubjectOfficialNameID") = 0
            newRow("Τύπος Σχολείου") = -1
            newRow("Μάθημα") = tr("ExamsSubject")
            Dim fixExamsSubject As String = getFixedExamSubject(tr("ExamsSubject"))
            Dim Code As String = ""
            Dim Subject As String = ""
            Dim tipexetasis As Integer = -1
            ' Code, name and both types are filled only when getFixedExamSubject returns a
            ' different string. Otherwise code and name stay empty and both types stay -1.
            If fixExamsSubject <> tr("ExamsSubject") Then
                If IsSubjectGymnasiou(tr("ExamsSubject")) Then newRow("Τύπος Σχολείου") = 2 Else newRow("Τύπος Σχολείου") = 3
                ' Takes the text between the first character and the first ")" as the code, and
                ' the text after ") " as the name. For "(ABC) Name", IndexOf(")") is 4, so
                ' Mid(s,2,3) gives "ABC" and Mid(s,7,…) gives "Name".
                Code = Mid(fixExamsSubject, 2, fixExamsSubject.IndexOf(")") - 1)
                Subject = Mid(fixExamsSubject, fixExamsSubject.IndexOf(")") + 3, fixExamsSubject.Length)

                ' The exam type is 7 by default and 8 when the code starts with "Γ". "Β Σειρά" in
                ' the original name then maps 7 to 9 and 8 to 10. Because the checks run in order,
                ' a 9 is not changed again by the second test.
                tipexetasis = 7
                If Strings.Left(Code, 1) = "Γ" Then tipexetasis = 8
                If tr("ExamsSubject").ToString.Contains("Β Σειρά") Then

                    If tipexetasis = 7 Then tipexetasis = 9
                    If tipexetasis = 8 Then tipexetasis = 10
                End If
            End If


            newRow("Κωδικός") = Code
            newRow("Ονομασία") = Subject
            newRow("Τύπος Εξέτασης") = tipexetasis
            OfficialExamsSubjects.Rows.Add(newRow)
        Next

        dgvOfficialExamsSubjects.DataSource = OfficialExamsSubjects
        dgvOfficialExamsSubjects.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        dgvOfficialExamsSubjects.Columns("tblExams_SubjectOfficialNameID").Visible = False
        Call changedgvColumnToCombo(dgvOfficialExamsSubjects, "Τύπος Σχολείου", MyModule.SchoolTypes)
        Call changedgvColumnToCombo(dgvOfficialExamsSubjects, "Τύπος Εξέτασης", MyModule.ExamTypes)
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Puts a combo column in place of a bound column at the same position. The cell stores the
    ''' dictionary key and shows its value. DataPropertyName keeps the new column bound to the same
    ''' DataTable column, and reusing Name keeps lookups by name such as Columns("…") working.
    ''' </summary>
    Private Sub changedgvColumnToCombo(ByVal Datagridview1 As DataGridView, ByVal ColumnName As String, ByVal Values As Dictionary(Of Int32, String))
        ' create key-value pairs combobox
        Dim combo As Int32 'combo column index
        Dim dtCombo As New DataTable
        dtCombo.Columns.Add("key", Type.GetType("System.Int32"))
        ' The display column takes the grid column's name so that DisplayMember can point to it.
        dtCombo.Columns.Add(ColumnName, Type.GetType("System.String"))
        For Each pair As KeyValuePair(Of Int32, String) In Values
            Dim ComboRow As DataRow = dtCombo.NewRow
            ComboRow.Item("key") = pair.Key
            ComboRow.Item(ColumnName) = pair.Value
            dtCombo.Rows.Add(ComboRow)
        Next
        ' If no column matches, the insert position stays 0.
        combo = 0
        For Each column As DataGridViewColumn In Datagridview1.Columns
            If column.Name = ColumnName Then
                combo = column.Index
                Exit For
            End If
        Next
        Datagridview1.Columns.Remove(ColumnName)
        Dim combocolumn As New DataGridViewComboBoxColumn
        With combocolumn
            .DataPropertyName = ColumnName
            .HeaderText = ColumnName
            .Name = ColumnName
            .DataSource = dtCombo
            .ValueMember = "key"
            .DisplayMember = ColumnName
        End With
        Datagridview1.Columns.Insert(combo, combocolumn)
    End Sub
    ''' <summary>
    ''' Deletes are done by the original ID, because a Deleted row's current values cannot be read.
    ''' Added rows are upserted by subject name, and Modified rows are inserted or updated depending
    ''' on whether their ID is -1. All three change sets are taken before any write is made.
    ''' </summary>
    Private Sub btnSaveOfficialSubjects_Click(sender As Object, e As EventArgs) Handles btnSaveOfficialSubjects.Click
        Cursor = Cursors.WaitCursor
        Dim deletedRowsACC As DataTable = OfficialExamsSubjects.GetChanges(DataRowState.Deleted)
        Dim newRowsACC As DataTable = OfficialExamsSubjects.GetChanges(DataRowState.Added)
        Dim modifiedRowsACC As DataTable = OfficialExamsSubjects.GetChanges(DataRowState.Modified)
        Dim sql As String
        Dim dt As DataTable
        If Not IsNothing(deletedRowsACC) Then
            For Each row As DataRow In deletedRowsACC.Rows
                Dim ID As Integer = row("tblExams_SubjectOfficialNameID", DataRowVersion.Original)
                sql = "DELETE FROM tblExams_SubjectOfficialName WHERE tblExams_SubjectOfficialNameID=" & ID
                RunSqlAccessR(sql, -10, 0)
            Next
        End If
        If Not IsNothing(newRowsACC) Then
            For Each row As DataRow In newRowsACC.Rows

                ' Single and double quotes are removed from every value before it goes into the
                ' SQL text, so a name containing an apostrophe is stored without it.
                Dim SchoolType As Integer = row("Τύπος Σχολείου").ToString.Replace("'", "").Replace(Chr(34), "").Trim
                Dim ExamsSubject As String = row("Μάθημα").ToString.Replace("'", "").Replace(Chr(34), "").Trim
                Dim SubjectCode As String = row("Κωδικός").ToString.Replace("'", "").Replace(Chr(34), "").Trim
                Dim SubjectOfficial As String = row("Ονομασία").ToString.Replace("'", "").Replace(Chr(34), "").Trim
                Dim ExamType As String = row("Τύπος Εξέτασης").ToString.Replace("'", "").Replace(Chr(34), "").Trim
                sql = "SELECT * FROM tblExams_SubjectOfficialName WHERE ExamsSubject='" & ExamsSubject & "'"
                dt = RunSqlAccessR(sql, -10, 0)
                ' When more than one stored row has this subject, all of them are deleted and the
                ' query is run again. The count then drops to 0, so the row is inserted fresh.
                ' Exactly one stored row is updated, and none leads to an insert.
                If dt.Rows.Count > 1 Then
                    sql = "DELETE FROM tblExams_SubjectOfficialName WHERE ExamsSubject='" & ExamsSubject & "'"
                    RunSqlAccessR(sql, -10, 0)
                    sql = "SELECT * FROM tblExams_SubjectOfficialName WHERE ExamsSubject='" & ExamsSubject & "'"
                    dt = RunSqlAccessR(sql, -10, 0)
                End If
                If dt.Rows.Count > 0 Then
                    sql = "UPDATE tblExams_SubjectOfficialName SET SchoolType = " & SchoolType & ", ExamsSubject = '" & ExamsSubject & "', SubjectCode = '" & SubjectCode & "', SubjectOfficial = '" & SubjectOfficial & "', ExamType = " & ExamType & " WHERE ExamsSubject ='" & ExamsSubject & "'"
                    RunSqlAccessR(sql, -10, 0)
                Else
                    sql = "INSERT INTO tblExams_SubjectOfficialName (SchoolType, ExamsSubject, SubjectCode, SubjectOfficial, ExamType) VALUES ('" & SchoolType & "', '" & ExamsSubject & "', '" & SubjectCode & "', '" & SubjectOfficial & "', '" & ExamType & "')"
                    RunSqlAccessR(sql, -10, 0)
                End If
            Next
        End If

        If Not IsNothing(modifiedRowsACC) Then
            For Each row As DataRow In modifiedRowsACC.Rows
                Dim ID As Integer = row("tblExams_SubjectOfficialNameID", DataRowVersion.Original)
                Dim SchoolType As String = row("Τύπος Σχολείου").ToString.Replace("'", "").Replace(Chr(34), "").Trim
                Dim ExamsSubject As String = row("Μάθημα").ToString.Replace("'", "").Replace(Chr(34), "").Trim
                Dim SubjectCode As String = row("Κωδικός").ToString.Replace("'", "").Replace(Chr(34), "").Trim
                Dim SubjectOfficial As String = row("Ονομασία").ToString.Replace("'", "").Replace(Chr(34), "").Trim
                Dim ExamType As String = row("Τύπος Εξέτασης").ToString.Replace("'", "").Replace(Chr(34), "").Trim
                ' ID -1 comes from the RIGHT JOIN load and means no row is stored yet, so an edit
                ' to such a row becomes an INSERT.
                If ID = -1 Then
                    sql = "INSERT INTO tblExams_SubjectOfficialName (SchoolType, ExamsSubject, SubjectCode, SubjectOfficial, ExamType) VALUES ('" & SchoolType & "', '" & ExamsSubject & "', '" & SubjectCode & "', '" & SubjectOfficial & "', '" & ExamType & "')"
                    RunSqlAccessR(sql, -10, 0)
                Else
                    sql = "UPDATE tblExams_SubjectOfficialName SET SchoolType = " & SchoolType & ", ExamsSubject = '" & ExamsSubject & "', SubjectCode = '" & SubjectCode & "', SubjectOfficial = '" & SubjectOfficial & "', ExamType = " & ExamType & " WHERE tblExams_SubjectOfficialNameID = " & ID
                    RunSqlAccessR(sql, -10, 0)
                End If
            Next
        End If
        ' The reload replaces the table with the stored rows and their new IDs. The AcceptChanges
        ' that follows runs on the fresh table.
        LoaddgvOfficialExamsSubjects()
        OfficialExamsSubjects.AcceptChanges()
        sql = "SELECT * FROM tblExams_SubjectOfficialName"
        dt = RunSqlAccessR(sql, -10, 0)
        ' When the table is now empty, DBCC CHECKIDENT with RESEED 0 makes the next inserted row
        ' get identity 1 again.
        If dt.Rows.Count = 0 Then
            sql = "DBCC CHECKIDENT(tblExams_SubjectOfficialName, RESEED, 0);"
            RunSqlAccessR(sql, -10, 0)
        End If
        MsgBox("Η αποθήκευση ολοκληρώθηκε.",, "Αποθήκευση")
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' First collects the distinct subject names of all selected cells. It then deletes every grid
    ''' row that has one of those names, so selecting a single cell removes all rows for that
    ''' subject. The rows stay marked Deleted in OfficialExamsSubjects until the save handler runs.
    ''' </summary>
    Private Sub btnDeleteDgvOfficialExamsSubjectRow_Click(sender As Object, e As EventArgs) Handles btnDeleteDgvOfficialExamsSubjectRow.Click
        Cursor = Cursors.WaitCursor
        Dim ToDeleteListofSubjects() As String = Nothing

        For Each selectedcell As DataGridViewCell In dgvOfficialExamsSubjects.SelectedCells
            Dim row As DataGridViewRow = dgvOfficialExamsSubjects.Rows(selectedcell.RowIndex)
            Dim Mathima As DataGridViewCell = row.Cells("Μάθημα")
            If Not IsNothing(Mathima.Value) Then
                If IsNothing(ToDeleteListofSubjects) Then
                    ' ReDim Preserve on a Nothing array creates a one-element array.
                    ReDim Preserve ToDeleteListofSubjects(0)
                    ToDeleteListofSubjects(0) = Mathima.Value
                Else
                    If Not ToDeleteListofSubjects.Contains(Mathima.Value) Then
                        ReDim Preserve ToDeleteListofSubjects(ToDeleteListofSubjects.Length)
                        ToDeleteListofSubjects(ToDeleteListofSubjects.Length - 1) = Mathima.Value
                    End If
                End If
            End If
        Next

        If Not IsNothing(ToDeleteListofSubjects) Then
            For Each subject As String In ToDeleteListofSubjects
                ' The rows are copied to a list first, because deleting bound rows changes the
                ' grid's row collection during the loop.
                For Each selectedrow As DataGridViewRow In dgvOfficialExamsSubjects.Rows.Cast(Of DataGridViewRow).ToList()
                    ' The row is deleted from the bound table, as removing a bound grid row does; Mono's
                    ' grid removes only its own row.
                    If selectedrow.Cells("Μάθημα").Value = subject Then CType(selectedrow.DataBoundItem, DataRowView).Delete()
                Next
            Next
        End If
        Cursor = Cursors.Default
    End Sub
#Region "Totals"
    ''' <summary>
    ''' Gathers the AM of every student row and builds a placeholder message naming the subjects
    ''' selected in dgvNoOfStudentsPerSubject. It then fills the contact tree of a new frmSMS and
    ''' ticks the nodes of the matching students. The dialog opens only if at least one node was
    ''' found.
    ''' </summary>
    Private Sub cmdSMS_Preview_Click(sender As Object, e As EventArgs) Handles cmdSMS_Preview.Click
        Cursor = Cursors.WaitCursor
        Dim AMList() As String = Nothing
        Dim listOfLessons As String = Nothing
        For Each dgvrow As DataGridViewRow In dgvNoOfStudentsPerSubject_Students.Rows
            If Not dgvrow.IsNewRow Then
                Dim abc As String = dgvrow.Cells("AM").Value
                If IsNothing(listOfLessons) Then listOfLessons = dgvrow.Cells("Μάθημα").Value Else If Not listOfLessons.Contains(dgvrow.Cells("Μάθημα").Value) Then listOfLessons += ";" & dgvrow.Cells("Μάθημα").Value
                If IsNothing(AMList) Then
                    ReDim Preserve AMList(0)
                    AMList(0) = abc
                Else
                    ReDim Preserve AMList(AMList.Length)
                    AMList(AMList.Length - 1) = abc
                End If
            End If
        Next
        Dim AMListString As String = Join(AMList, ",")
        Dim MathimataString As String = ""
        Dim selectedRow As DataGridViewSelectedRowCollection = dgvNoOfStudentsPerSubject.SelectedRows
        For Each rw As DataGridViewRow In selectedRow
            MathimataString += getFixedExamSubject(rw.Cells("Μάθημα").Value) & ", "
        Next
        ' Removes the trailing ", ", so two selected subjects A and B give "A, B".
        If MathimataString.Length >= 2 Then MathimataString = Strings.Left(MathimataString, MathimataString.Length - 2)
        Dim SMSMessage = "<Πληκρολογήστε το μήνυμα σας για το μάθημα " & MathimataString & ">"
        ' The plural wording is used when more than one subject row is selected.
        If selectedRow.Count > 1 Then
            SMSMessage = "<Πληκρολογήστε το μήνυμα σας για τα μαθήματα " & MathimataString & ">"
        End If

        Dim dlgSMS As New frmSMS
        dlgSMS.txtSMS.Text = SMSMessage
        ' The tree must be filled before CheckNode runs, or there are no nodes to tick.
        dlgSMS.TreeViewFill()


        Dim sql As String = "SELECT [AM] AS AM, [LastName] AS Επίθετο, [FirstName] AS Όνομα, [Class] AS Τάξη FROM [Students] " &
        "WHERE AM IN (" & AMListString & ")"

        Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)
        Dim Contactpersons() As String = Nothing
        For Each contact As DataRow In dt.Rows
            ' The text is the last AM_Length characters of the AM, then the surname and first
            ' name, separated by spaces. It has to equal a node's text exactly for CheckNode to
            ' match it. Duplicate texts are added only once.
            Dim abc As String = Strings.Right(contact("AM"), AM_Length) & " " & contact("Επίθετο") & " " & contact("Όνομα")
            If IsNothing(Contactpersons) Then
                ReDim Preserve Contactpersons(0)
                Contactpersons(Contactpersons.Count - 1) = abc
            Else
                If Not Contactpersons.Contains(abc) Then
                    ReDim Preserve Contactpersons(Contactpersons.Count)
                    Contactpersons(Contactpersons.Count - 1) = abc
                End If
            End If
        Next

        If Not IsNothing(Contactpersons) Then
            Dim AckeFound As Boolean = False
            For Each item As String In Contactpersons
                ' Every contact is checked, with no early exit, so all matching nodes are ticked,
                ' not just the first.
                If CheckNode(dlgSMS.tvContacts.Nodes, item) Then AckeFound = True 'update flag το οποίο ψάχνει αν βρήκε ακέρια τηλέφωνα για αποστολή
            Next
            If AckeFound Then
                dlgSMS.ShowDialog()
                dlgSMS.Dispose()
            Else
                MsgBox("Δεν υπάρχει καταχωρημένο τηλέφωνο για κανένα μαθητή/τρια." & vbCrLf & "Η αποστολή του μηνύματος δεν μπορεί να πραγματοποιηθεί.", MsgBoxStyle.Information, "Δεν υπάρχει τηλέφωνο.")
            End If
        Else
            MsgBox("Δεν υπάρχουν μαθητές για αποστολή μηνύματος.", MsgBoxStyle.Information, "Ακύρωση αποστολής.")
        End If
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Walks the tree depth-first and ticks and scrolls to each leaf below the top level whose text
    ''' matches. It returns True if any node at any depth matched, and the recursive result is
    ''' combined into FoundNode.
    ''' </summary>
    Private Function CheckNode(ByVal nodes As TreeNodeCollection, ByVal NodeToCheckText As String, Optional ByVal FoundNode As Boolean = False) As Boolean
        For Each node As TreeNode In nodes
            If node.Text = NodeToCheckText AndAlso node.Level > 0 AndAlso node.Nodes.Count = 0 Then
                node.Checked = True
                node.EnsureVisible()
                FoundNode = True
            End If
            If CheckNode(node.Nodes, NodeToCheckText, FoundNode) Then FoundNode = True 'πρέπει να γίνει έτσι ώστε να κάνει loop μέσα και κατά την κλήση της αναδρομικής
        Next
        Return FoundNode
    End Function
    ''' <summary>
    ''' The name comes from the ΟΝΟΜΑΤΕΠΩΝΥΜΟ cell and the date from the current column's header.
    ''' When the current cell is in the name or total ("Συν.") column, an empty date is passed
    ''' instead.
    ''' </summary>
    Private Sub dgvTotals_SelectionChanged(sender As Object, e As EventArgs) Handles dgvTotals.SelectionChanged
        If Not IsNothing(dgvTotals.CurrentRow) Then
            Dim AM As String = dgvTotals.CurrentRow.Cells("ΟΝΟΜΑΤΕΠΩΝΥΜΟ").Value
            Dim DateExam As String = dgvTotals.CurrentCell.OwningColumn.HeaderText
            Select Case DateExam
                Case "ΟΝΟΜΑΤΕΠΩΝΥΜΟ", "Συν."
                    Call addColoursToDates(AM, "")
                Case Else
                    Call addColoursToDates(AM, dgvTotals.CurrentCell.OwningColumn.HeaderText)
            End Select
        End If
    End Sub
#End Region

End Class
