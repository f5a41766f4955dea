' Lists what a chosen teacher covers on the checked weekdays, either the students in the teacher's
' class or choice groups or the rooms the teacher uses. Load decides whether the SMS button shows,
' ticks every day without triggering reloads, then fills the teacher combo. The teacher combo, the
' day list and the two radio buttons all rebuild the grid through LoadResults_Students. Each
' change of the grid's data source refreshes the count label. The SMS button gathers distinct
' students from the grid, ticks their matching leaf nodes in a frmSMS contact tree, and opens that
' form only if at least one match was found.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.StartPanel
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Public Class frmSearchTeacherContacts
    Private Sub frmSearchTeacherContacts_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' A privilege value of 3 or lower always shows the SMS button. Otherwise it appears only
        ' if the current TeacherName has an approved extra duty of type 1, 7 or 14.
        If UserPrivilages() <= 3 Then
            cmdSMSPreview.Visible = True
        End If

        If cmdSMSPreview.Visible = False Then
            Dim sql As String

            ' Single quotes in the name are doubled so the name stays inside the SQL string
            ' literal.
            sql = "SELECT * FROM tblExtraDuties WHERE dtApproved = 1 And dtTeacherName='" & Replace(TeacherName, "'", "''") & "';"

            Dim dtEDs As DataTable = RunSqlAccessR(sql, -10, 0)

            If dtEDs.Rows.Count > 0 Then
                Dim distinctTypes = dtEDs.AsEnumerable.Select(Function(dt) dt("dtType")).Distinct

                If distinctTypes.Contains(1) Or distinctTypes.Contains(7) Or distinctTypes.Contains(14) Then
                    cmdSMSPreview.Visible = True
                End If
            End If
        End If

        ' The handler is detached so that ticking every day does not reload the grid once per
        ' item. LoadTeachers then leads to the only load.
        RemoveHandler chklbDays.ItemCheck, AddressOf chklbDays_ItemCheck
        For i = 0 To chklbDays.Items.Count - 1
            chklbDays.SetItemChecked(i, True)
        Next
        AddHandler chklbDays.ItemCheck, AddressOf chklbDays_ItemCheck

        LoadTeachers()
    End Sub
    Private Sub LoadTeachers()
        Cursor = Cursors.WaitCursor

        Dim dtTeachers As New DataTable

        dtTeachers.Columns.Add("text", Type.GetType("System.String"))
        dtTeachers.Columns.Add("value", Type.GetType("System.Int32"))

        Dim id As Integer = 0
        ' Key 0 is the prompt entry, and LoadResults_Students treats value 0 as no teacher. With
        ' two teachers in TimeTable, the rows are 0 for the prompt, then 1 and 2 for the teachers
        ' in name order.
        Dim descriptions As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String) From {{id, "Επιλέξτε Καθηγητή"}}

        Dim sql As String = "SELECT DISTINCT [TeacherName] FROM [TimeTable] ORDER BY TeacherName"

        Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)

        For Each dr As DataRow In dt.Rows
            id += 1
            descriptions.Add(id, dr("TeacherName"))
        Next

        For Each kvp As KeyValuePair(Of Integer, String) In descriptions
            Dim row As DataRow = dtTeachers.NewRow()
            row("text") = kvp.Value
            row("value") = kvp.Key
            dtTeachers.Rows.Add(row)
        Next

        ' Binding and selecting value 0 can raise SelectedIndexChanged, but the prompt's 0 value
        ' makes that reload a no-op.
        cmbTeachers.DataSource = dtTeachers
        cmbTeachers.DisplayMember = "text"
        cmbTeachers.ValueMember = "value"

        cmbTeachers.SelectedValue = 0

        Cursor = Cursors.Default
    End Sub

    Private Sub cmbTeachers_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbTeachers.SelectedIndexChanged

        LoadResults_Students()

    End Sub

    Private Sub LoadResults_Students()
        Cursor = Cursors.WaitCursor
        dgvResults.DataSource = Nothing
        If cmbTeachers.Items.Count > 0 Then
            ' Index 1 of the bound DataRowView is the "value" column, so the prompt row skips the
            ' query and leaves the grid empty.
            If cmbTeachers.SelectedItem(1) <> 0 Then
                Dim sql As String = ""

                Dim dt As DataTable
                Dim teacher As String = cmbTeachers.Text
                ' With no days checked this becomes a zero-length array, not Nothing. The query
                ' then filters on Day IN ('') and returns no rows.
                Dim checkedDays(chklbDays.CheckedItems.Count - 1) As String
                For i = 0 To chklbDays.CheckedItems.Count - 1
                    checkedDays(i) = chklbDays.CheckedItems(i).ToString
                Next
                If IsNothing(checkedDays) = False Then
                    ' For checked days A and B, this gives A', 'B. The quotes in the SQL text
                    ' complete it to 'A', 'B'.
                    Dim daysIn As String = String.Join("', '", checkedDays)

                    If rbStudents.Checked = True Then
                        ' The student set is the union of students whose Class, and students whose
                        ' StudentChoices Choice, is one of the teacher's TmSynd groups on those
                        ' days. Blank, '---' and '***' groups are excluded. Other handlers read
                        ' the aliases StudentID, ΑΜ, Επώνυμο and Όνομα by name. Κινητό picks the
                        ' mobile number given by DefaultTel 1, 2 or 3, and gives 0 otherwise.
                        sql = "DECLARE @TeacherName varchar(MAX) = '" & Replace(teacher, "'", "''") & "'
SELECT [StudentID]
      ,[Students].[AM] AS ΑΜ
      ,[Students].[LastName] AS Επώνυμο
      ,[Students].[FirstName] AS Όνομα

      ,[Class] AS Τμήμα
	  ,HomeLandLine AS Σταθερό
	  ,StMobNo AS [Κιν. Μαθητή (1)]
	  ,F_MobPhone AS  [Κιν. Πατέρα (2)]
	  ,M_MobPhone AS [Κιν. Μητέρας (3)]
	  ,DefaultTel AS [Προτίμηση]


                    ,ID AS Ταυτότητα
				  ,CONVERT(varchar, DateOfBirth, 103) AS [Ημ. Γέννησης]
				  ,TownVillage AS [Επαρχία Διαμονής]
				  ,CASE
				  WHEN DefaultTel=1 THEN StMobNo
				  WHEN DefaultTel=2 THEN F_MobPhone
				  WHEN DefaultTel=3 THEN M_MobPhone
				  ELSE 0 
				  END AS Κινητό

  FROM [Students] left join tblRegistration_Students ON right(Students.AM," & AM_Length & ")=tblRegistration_Students.AM
  WHERE StudentID IN (
  SELECT [StudentID] FROM [Students] WHERE Class IN (SELECT DISTINCT [TmSynd] FROM [TimeTable] WHERE TeacherName =@TeacherName and TmSynd<>'' and TmSynd<>'---' and TmSynd<>'***' AND Day IN ('" & daysIn & "'))
UNION
SELECT [StudentID] FROM StudentChoices WHERE Choice IN (SELECT DISTINCT [TmSynd] FROM [TimeTable] WHERE TeacherName =@TeacherName and TmSynd<>'' and TmSynd<>'---' and TmSynd<>'***' AND Day IN ('" & daysIn & "'))
  )
  ORDER BY Class, [Students].LastName, [Students].FirstName"
                    End If

                    ' The rooms view returns only the distinct non-empty Room values for the same
                    ' teacher and days.
                    If rbRooms.Checked = True Then
                        sql = "DECLARE @TM nvarchar(255)='" & Replace(teacher, "'", "''") & "'

SELECT DISTINCT [Room] AS Αίθουσα FROM [TimeTable] WHERE TeacherName=@TM AND Day IN ('" & daysIn & "') AND Room<>'' ORDER BY Room"
                    End If

                    dt = RunSqlAccessR(sql, -10, 0)

                    dgvResults.DataSource = dt

                    dgvResults.AutoResizeColumns()

                End If
            End If
        End If
        Cursor = Cursors.Default
    End Sub

    Private Sub cmdExportToExcel_Click(sender As Object, e As EventArgs) Handles cmdExportToExcel.Click
        ExportDGVtoExcel(dgvResults)
    End Sub

    Private Sub dgvResults_DataSourceChanged(sender As Object, e As EventArgs) Handles dgvResults.DataSourceChanged
        ' This runs both when the grid is cleared and when the new table is bound, so the label
        ' drops to 0 in between.
        Dim dt As DataTable = dgvResults.DataSource

        If IsNothing(dt) Then
            lblSubjectCount.Text = 0
        Else
            If rbStudents.Checked = True Then
                ' A student reached through both a class and a choice group counts once, because
                ' distinct ΑΜ values are counted.
                Dim StudentsTotal As Integer = (From sql In dt.AsEnumerable() Select sql.Field(Of Integer)("ΑΜ")).Distinct.Count
                lblSubjectCount.Text = StudentsTotal
                dgvResults.Columns("StudentID").Visible = False
            End If
            If rbRooms.Checked = True Then
                ' Rooms are already distinct in the query, so this equals the row count.
                Dim StudentsTotal As Integer = (From sql In dt.AsEnumerable() Select sql.Field(Of String)("Αίθουσα")).Distinct.Count
                lblSubjectCount.Text = StudentsTotal
            End If
        End If
    End Sub

    Private Sub cmdSMSPreview_Click(sender As Object, e As EventArgs) Handles cmdSMSPreview.Click
        If IsNothing(dgvResults.DataSource) = True Then
            MsgBox("Δεν υπάρχουν μαθητές για αποστολή μηνύματος.", MsgBoxStyle.Information, "Ακύρωση αποστολής.")
        Else
            Dim strSMS As String = ""

            Dim dt As DataTable = dgvResults.DataSource

            Dim smsForm As New frmSMS
            smsForm.txtSMS.Text = strSMS
            ' The tree must be filled before CheckNode runs, or there would be no nodes to match.
            smsForm.TreeViewFill()

            ' Builds one "AM Surname Name" string per distinct student, in the same text as the
            ' contact tree's leaf nodes. Each new student grows the array by one through ReDim
            ' Preserve.
            Dim arrListStudents() As String = Nothing
            For Each row As DataRow In dt.Rows
                Dim StudentText As String = row("ΑΜ") & " " & row("Επώνυμο") & " " & row("Όνομα")
                If IsNothing(arrListStudents) = True Then
                    ReDim arrListStudents(0)
                    arrListStudents(arrListStudents.Count - 1) = StudentText
                Else
                    If arrListStudents.Contains(StudentText) = False Then
                        ReDim Preserve arrListStudents(arrListStudents.Count)
                        arrListStudents(arrListStudents.Count - 1) = StudentText
                    End If
                End If
            Next


            If Not IsNothing(arrListStudents) Then

                Dim TelExists As Boolean = False

                For Each StudentToUse In arrListStudents
                    ' Every student is ticked where found. Sending proceeds if any single student
                    ' has a matching node.
                    Dim result As Boolean = CheckNode(smsForm.tvContacts.Nodes, StudentToUse, False)
                    If result = True Then
                        TelExists = True
                    End If
                Next

                If TelExists = True Then
                    ' The form is disposed after the modal dialog closes, and also on each path
                    ' that never shows it.
                    smsForm.ShowDialog()
                    smsForm.Dispose()
                Else
                    MsgBox("Δεν υπάρχει καταχωρημένο τηλέφωνο για κανένα μαθητή/τρια." & vbNewLine &
                           "Η αποστολή του μηνύματος δεν μπορεί να πραγματοποιηθεί.", MsgBoxStyle.Information, "Δεν υπάρχει τηλέφωνο.")
                    smsForm.Dispose()
                End If
            Else
                MsgBox("Δεν υπάρχουν μαθητές για αποστολή μηνύματος.", MsgBoxStyle.Information, "Ακύρωση αποστολής.")
                smsForm.Dispose()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Walks the tree depth-first and ticks and reveals every leaf below the root level whose text
    ''' matches. Group nodes with the same text are not ticked. FoundNode is passed down and OR-ed
    ''' with each subtree's result, so once true it stays true for the whole walk.
    ''' </summary>
    Private Function CheckNode(nodes As TreeNodeCollection, NodeToCheckText As String, Optional FoundNode As Boolean = False) As Boolean
        For Each node As TreeNode In nodes

            If node.Text = NodeToCheckText AndAlso node.Level > 0 AndAlso node.Nodes.Count = 0 Then
                node.Checked = True
                node.EnsureVisible()
                FoundNode = True
            End If
            If CheckNode(node.Nodes, NodeToCheckText, FoundNode) Then FoundNode = True

        Next
        Return FoundNode
    End Function

    Private Sub chklbDays_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles chklbDays.ItemCheck
        ' ItemCheck fires before the new state is applied, so the state is set here first.
        ' Otherwise LoadResults_Students would read the old CheckedItems. Detaching the handler
        ' stops SetItemCheckState from re-entering this method.
        RemoveHandler chklbDays.ItemCheck, AddressOf chklbDays_ItemCheck
        chklbDays.SetItemCheckState(e.Index, e.NewValue)
        AddHandler chklbDays.ItemCheck, AddressOf chklbDays_ItemCheck
        LoadResults_Students()
    End Sub

    Private Sub rbStudents_CheckedChanged(sender As Object, e As EventArgs) Handles rbStudents.CheckedChanged
        ' CheckedChanged also fires on the radio button being unchecked. This test makes a switch
        ' reload the grid only once.
        If rbStudents.Checked Then
            cmdSMSPreview.Enabled = True
            LoadResults_Students()
        End If

    End Sub

    Private Sub rbRooms_CheckedChanged(sender As Object, e As EventArgs) Handles rbRooms.CheckedChanged
        If rbRooms.Checked Then
            ' The rooms grid has no student columns to send to, so SMS is disabled.
            cmdSMSPreview.Enabled = False
            LoadResults_Students()
        End If
    End Sub
End Class
