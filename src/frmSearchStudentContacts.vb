''' <summary>
''' Implements a search form that finds the contacts of students who share classes with a chosen
''' student, or the teachers and rooms of that student's classes, limited to the weekdays ticked in
''' chklbDays. On load, the SMS button's visibility is set, every day is ticked and the class combo
''' is filled. Choosing a class refills the student combo. Choosing a student, a day or a radio
''' button reruns LoadResults_Students. The grid's DataSourceChanged handler updates the count
''' label. In student mode, the SMS button passes the listed students to frmSMS.
''' </summary>
Public Class frmSearchStudentContacts
    Private Sub frmSearchStudentContacts_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The SMS button is shown when UserPrivilages() returns 3 or less. Otherwise the duty
        ' check below decides.
        If Not UserPrivilages() > 3 Then
            cmdSMSPreview.Visible = True
        End If

        If cmdSMSPreview.Visible = False Then
            ' For other users, the button appears only if the current teacher has an approved
            ' extra duty whose dtType is 1, 7 or 14. Quotes in TeacherName are doubled so they
            ' stay inside the SQL literal.
            Dim sql = "SELECT * FROM tblExtraDuties WHERE dtApproved = 1 And dtTeacherName='" & Replace(TeacherName, "'", "''") & "';"
            Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)
            If dt.Rows.Count > 0 Then
                Dim dt_Roles = From dt1 In dt Select dt1("dtType") Distinct
                If dt_Roles.Contains(1) Or dt_Roles.Contains(7) Or dt_Roles.Contains(14) Then
                    cmdSMSPreview.Visible = True
                End If
            End If
        End If

        With chklbDays
            ' The ItemCheck handler is detached while every day is ticked, so that ticking items
            ' here does not run a search for each one.
            RemoveHandler .ItemCheck, AddressOf chklbDays_ItemCheck
            For i = 0 To .Items.Count - 1
                .SetItemChecked(i, True)
            Next
            AddHandler .ItemCheck, AddressOf chklbDays_ItemCheck
        End With
        LoadClasses()

    End Sub

    Private Sub LoadClasses()
        Dim dt As New DataTable
        dt.Columns.Add("text", Type.GetType("System.String"))
        dt.Columns.Add("value", Type.GetType("System.Int32"))
        Dim sql As String
        Dim dtData As DataTable

        Dim i As Integer = 0
        ' Key 0 is kept for the all-classes entry. The real classes get keys 1, 2, 3 and so on in
        ' query order, so only key 0 has a meaning.
        Dim lst As New Dictionary(Of Integer, String) From {
            {i, "Όλα τα Τμήματα"}
        }

        sql = "SELECT DISTINCT Class FROM Students JOIN StudentChoices ON Students.StudentID=StudentChoices.StudentID ORDER BY Class"
        dtData = RunSqlAccessR(sql, -10, 0)

        For Each dr As DataRow In dtData.Rows
            i += 1
            lst.Add(i, dr("Class"))
        Next

        For Each item In lst
            Dim dr As DataRow = dt.NewRow
            dr("text") = item.Value
            dr("value") = item.Key
            dt.Rows.Add(dr)
        Next

        With cmbClass
            .DataSource = dt
            ' The handler is detached only while the display and value members are set.
            ' SelectedValue = 0 then selects the all-classes entry with the handler attached
            ' again.
            RemoveHandler .SelectedIndexChanged, AddressOf cmbClass_SelectedIndexChanged
            .DisplayMember = "text"
            .ValueMember = "value"
            AddHandler .SelectedIndexChanged, AddressOf cmbClass_SelectedIndexChanged
            .SelectedValue = 0
        End With
    End Sub

    Private Sub cmbClass_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbClass.SelectedIndexChanged
        Cursor = Cursors.WaitCursor
        LoadClassResults()
        Cursor = Cursors.Default
    End Sub

    Private Sub LoadClassResults()
        Cursor = Cursors.WaitCursor
        ' The student combo's handler is detached while it is refilled, so that building its list
        ' does not query results. The grid is then cleared because the selection returns to the
        ' all-students entry.
        With cmbStudent
            RemoveHandler .SelectedIndexChanged, AddressOf cmbStudent_SelectedIndexChanged
            LoadcmbStudents()
            AddHandler .SelectedIndexChanged, AddressOf cmbStudent_SelectedIndexChanged
        End With
        dgvResults.DataSource = Nothing
        Cursor = Cursors.Default
    End Sub

    Private Sub LoadcmbStudents()
        Cursor = Cursors.WaitCursor
        Dim dt As New DataTable
        dt.Columns.Add("text", Type.GetType("System.String"))
        dt.Columns.Add("value", Type.GetType("System.Int32"))

        Dim i As Integer = 0
        ' The dictionary is keyed by AM, and key 0 stands for the all-students entry. A student
        ' whose AM is 0 would therefore collide with that entry.
        Dim lst As New Dictionary(Of Integer, String) From {
            {i, "Όλοι οι Μαθητές"}
        }

        Dim sql As String
        Dim dtData As DataTable

        ' Item(1) is the value column of the selected row, and 0 means all classes. Otherwise the
        ' combo's display text, which is the class name, filters the query.
        If cmbClass.SelectedItem.Item(1) = 0 Then
            sql = "SELECT DISTINCT AM, LastName, FirstName, Class FROM Students JOIN StudentChoices ON Students.StudentID=StudentChoices.StudentID ORDER BY LastName, FirstName, AM"
        Else
            Dim selClass = cmbClass.Text
            sql = "SELECT DISTINCT AM, LastName, FirstName, Class FROM Students JOIN StudentChoices ON Students.StudentID=StudentChoices.StudentID WHERE Class='" & Replace(selClass, "'", "''") & "' ORDER BY LastName, FirstName, AM"
        End If
        dtData = RunSqlAccessR(sql, -10, 0)


        For Each dr As DataRow In dtData.Rows
            i = dr("AM")
            ' When an AM repeats, an error box is shown and only the first student with that AM is
            ' kept. Each entry's text reads as AM, surname, first name and class joined by spaces.
            If lst.ContainsKey(i) Then
                MessageBox.Show("Υπάρχουν μαθητές με τον ίδιο αριθμό μητρώου. Παρακαλώ ενημερώστε τον διαχειριστή του συστήματος.", "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification, False)
            Else
                lst.Add(i, dr("AM") & " " & dr("LastName") & " " & dr("FirstName") & " " & dr("Class"))
            End If
        Next

        For Each item In lst
            Dim dr As DataRow = dt.NewRow
            dr("text") = item.Value
            dr("value") = item.Key
            dt.Rows.Add(dr)
        Next

        With cmbStudent
            .DataSource = dt
            .DisplayMember = "text"
            .ValueMember = "value"
            .SelectedValue = 0
        End With

        Cursor = Cursors.Default
    End Sub

    Private Sub cmbStudent_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbStudent.SelectedIndexChanged
        LoadResults_Students()
    End Sub

    Private Sub LoadResults_Students()
        Cursor = Cursors.WaitCursor
        dgvResults.DataSource = Nothing
        Dim sql As String
        Dim dtData As DataTable

        If cmbStudent.Items.Count > 0 Then
            ' Value 0 is the all-students entry. It leaves the grid cleared, because the grid was
            ' emptied above and no query runs.
            If cmbStudent.SelectedItem.Item(1) <> 0 Then
                Dim selStudent As String = ""
                Dim selStudentAM As String = cmbStudent.SelectedItem.Item(1)

                ' When no day is ticked, the array has zero length but is not Nothing. The query
                ' therefore still runs, and its IN list becomes ('').
                Dim days(chklbDays.CheckedItems.Count - 1) As String
                For j = 0 To chklbDays.CheckedItems.Count - 1
                    days(j) = chklbDays.CheckedItems.Item(j).ToString
                Next
                If Not IsNothing(days) Then
                    Dim space As String = "', '"
                    ' Ticked days A and B join to "A', 'B", which the quotes around the splice
                    ' turn into ('A', 'B').
                    Dim daysWhere As String = String.Join(space, days)
                    If rbStudents.Checked Then
                        ' Lists every student who belongs, either as a home class or as a choice,
                        ' to any class of the selected student that has a timetable row on a
                        ' ticked day. The guardian mobile is chosen by DefaultTel: 1 gives the
                        ' student's mobile, 2 the father's and 3 the mother's, and any other value
                        ' gives 0.
                        selStudent = "DECLARE @AM varchar(30) = '" & selStudentAM & "'


            SELECT distinct Students.[StudentID]
                  ,[Students].[AM] AS ΑΜ
                    ,[Class] AS Τμήμα

                  ,[Students].[FirstName] AS Όνομα
                  ,[Students].[LastName] AS Επώνυμο
                    ,ID AS Ταυτότητα
                    ,CASE
				  WHEN DefaultTel=1 THEN StMobNo
				  WHEN DefaultTel=2 THEN F_MobPhone
				  WHEN DefaultTel=3 THEN M_MobPhone
				  ELSE 0 
				  END AS [Κινητό Κηδεμόνα]
                  ,CONVERT(varchar, DateOfBirth, 111) AS [Ημ. Γέννησης] 
            	  ,TownVillage AS [Επαρχία Διαμονής]

                    ,HomeLandLine AS Σταθερό
            	  ,StMobNo AS [Κιν. Μαθητή (1)]
            	  ,F_MobPhone AS  [Κιν. Πατέρα (2)]
            	  ,M_MobPhone AS [Κιν. Μητέρας (3)]
            	  ,DefaultTel AS [Προτίμηση]


				  
				  
				  


              FROM [Students] 
              left join tblRegistration_Students ON right(Students.AM," & AM_Length & ")=tblRegistration_Students.AM
              WHERE Students.StudentID IN (
            Select StudentID From Students Where Class IN (Select Distinct Class From
            (
Select Class From Students Where AM=@AM
            Union
            Select Choice From StudentChoices Where StudentID IN (Select StudentID From Students where AM=@AM)
            ) As Set1 
            Join TimeTable On Class=TmSynd
            Where Day In ('" & daysWhere & "'))
            Union
            Select StudentID From StudentChoices Where Choice IN (Select Distinct Class From
            (
Select Class From Students Where AM=@AM
            Union
            Select Choice From StudentChoices Where StudentID IN (Select StudentID From Students where AM=@AM)
            ) As Set1 
            Join TimeTable On Class=TmSynd
            Where Day In ('" & daysWhere & "'))
            )
            ORDER BY Class, [Students].LastName, [Students].FirstName"
                    End If

                    If rbRooms.Checked Then
                        ' Lists the distinct teacher and room pairs from the timetable for the
                        ' selected student's home class and chosen classes on the ticked days.
                        selStudent = "DECLARE @AM varchar(30)='" & selStudentAM & "'

SELECT DISTINCT [TeacherName] AS Διδάσκων
      
     
      ,[Room] AS Αίθουσα
      
  FROM [TimeTable]
  WHERE TmSynd IN 
  (
SELECT Class FROM [Students] WHERE StudentID IN (SELECT [StudentID] FROM [Students] WHERE AM=@AM)
UNION
SELECT Choice FROM StudentChoices WHERE StudentID IN (SELECT [StudentID] FROM [Students] WHERE AM=@AM)
) AND Day In ('" & daysWhere & "') ORDER BY Room"
                    End If

                    sql = selStudent

                    dtData = RunSqlAccessR(sql, -10, 0)

                    dgvResults.DataSource = dtData

                    ' Setting DataSource raises dgvResults_DataSourceChanged, which refreshes the
                    ' count label.
                    dgvResults.AutoResizeColumns()
                End If
            End If
        End If

        Cursor = Cursors.Default
    End Sub

    Private Sub cmdExportToExcel_Click(sender As Object, e As EventArgs) Handles cmdExportToExcel.Click
        ExportExcel.ExportDGVtoExcel(dgvResults)
    End Sub

    Private Sub dgvResults_DataSourceChanged(sender As Object, e As EventArgs) Handles dgvResults.DataSourceChanged
        ' A cleared grid sets the count to 0. Otherwise, student mode counts distinct AMs and
        ' hides the StudentID column, and room mode counts distinct teachers.
        Dim _dt As DataTable = dgvResults.DataSource
        If IsNothing(_dt) Then
            lblSubjectCount.Text = 0
            Exit Sub
        End If
        If rbStudents.Checked = True Then
            Dim subjects = (From sql In _dt
                            Select sql.Field(Of Int32)("ΑΜ")).Distinct
            Dim resultCount As Integer = subjects.Count
            lblSubjectCount.Text = resultCount
            dgvResults.Columns("StudentID").Visible = False
        End If

        If rbRooms.Checked = True Then
            Dim subjects = (From sql In _dt
                            Select sql.Field(Of String)("Διδάσκων")).Distinct
            Dim resultCount As Integer = subjects.Count
            lblSubjectCount.Text = resultCount
        End If
    End Sub

    Private Sub cmdSMSPreview_Click(sender As Object, e As EventArgs) Handles cmdSMSPreview.Click
        If IsNothing(dgvResults.DataSource) Then
            MsgBox("Δεν υπάρχουν μαθητές για αποστολή μηνύματος.", vbInformation, "Ακύρωση αποστολής.")
            Exit Sub
        End If
        Dim msg As String = ""
        ' The grid must hold the student-mode columns ΑΜ, Επώνυμο and Όνομα. The SMS button is
        ' disabled in room mode for this reason.
        Dim dt As DataTable = dgvResults.DataSource
        Dim frm As New frmSMS()
        frm.txtSMS.Text = msg
        frm.TreeViewFill()
        Dim students() As String = Nothing

        ' Builds a list of unique "AM surname first-name" strings. The array grows by one element
        ' for each new name, so a student who appears in several rows is added once.
        For Each dr As DataRow In dt.Rows
            Dim studentName As String = dr("ΑΜ") & " " & dr("Επώνυμο") & " " & dr("Όνομα")
            If IsNothing(students) Then
                ReDim students(0)
                students(students.Count - 1) = studentName
            Else
                If students.Contains(studentName) = False Then
                    ReDim Preserve students(students.Count)
                    students(students.Count - 1) = studentName
                End If
            End If
        Next

        If Not IsNothing(students) Then
            Dim checkedAny As Boolean = False
            For Each student In students
                ' A student counts only if CheckNode finds and ticks a matching node in frmSMS's
                ' contact tree. The dialog opens only when at least one student was ticked.
                If CheckNode(frm.tvContacts.Nodes, student, False) = True Then
                    checkedAny = True
                End If
            Next

            If checkedAny = True Then
                frm.ShowDialog()
                frm.Dispose()
            Else
                frm.Dispose()
                MsgBox("Δεν υπάρχει καταχωρημένο τηλέφωνο για κανένα μαθητή/τρια." & vbNewLine &
                           "Η αποστολή του μηνύματος δεν μπορεί να πραγματοποιηθεί.", vbInformation, "Δεν υπάρχει τηλέφωνο.")
            End If
        Else
            MsgBox("Δεν υπάρχουν μαθητές για αποστολή μηνύματος.", vbInformation, "Ακύρωση αποστολής.")
            frm.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Searches depth-first through the whole tree. Only a node with exactly matching text that is
    ''' neither a root nor has children gets checked and scrolled into view. Returns True if any
    ''' such node was found in this subtree. FoundNode is passed by value, so each result is passed
    ''' up through the return value.
    ''' </summary>
    Private Function CheckNode(nodes As TreeNodeCollection, NodeToCheckText As String, Optional FoundNode As Boolean = False) As Boolean
        For Each node As TreeNode In nodes
            If node.Text = NodeToCheckText Then
                If node.Level > 0 AndAlso node.Nodes.Count = 0 Then
                    node.Checked = True
                    node.EnsureVisible()
                    FoundNode = True
                End If
            End If
            If CheckNode(node.Nodes, NodeToCheckText, FoundNode) Then FoundNode = True
        Next
        Return FoundNode
    End Function

    Private Sub chklbDays_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles chklbDays.ItemCheck
        With chklbDays
            ' ItemCheck fires before the item's state changes. The new state is applied here, with
            ' the handler detached to avoid re-entry, so that the search below reads the updated
            ' ticked days.
            RemoveHandler .ItemCheck, AddressOf chklbDays_ItemCheck
            .SetItemCheckState(e.Index, e.NewValue)
            AddHandler .ItemCheck, AddressOf chklbDays_ItemCheck
        End With
        LoadResults_Students()
    End Sub

    Private Sub rbStudents_CheckedChanged(sender As Object, e As EventArgs) Handles rbStudents.CheckedChanged
        ' Only the button that becomes checked acts, so switching modes runs one search rather
        ' than two.
        If rbStudents.Checked = True Then
            cmdSMSPreview.Enabled = True
            LoadResults_Students()
        End If
    End Sub

    Private Sub rbRooms_CheckedChanged(sender As Object, e As EventArgs) Handles rbRooms.CheckedChanged
        If rbRooms.Checked = True Then
            cmdSMSPreview.Enabled = False
            LoadResults_Students()
        End If
    End Sub
End Class
