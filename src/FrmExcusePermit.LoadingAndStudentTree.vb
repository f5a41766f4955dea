' Sets up and loads the excuse-permit form for whichever tab is visible. The shared "_In_Out"
' fields are pointed at either the first tab's controls or the "_In" tab's controls, and every
' later method works only through those fields. The student tree has one root with grade nodes,
' class nodes and student leaves, plus an alphabetical branch whose student leaves sit one level
' higher. The load fills the fields, blank or from stored rows, and checks the matching students.
' The AfterCheck handler cascades checks down the tree, mirrors each student between the two
' branches and updates ancestors. After the outermost change it refreshes the count label and the
' grid.
Partial Public Class FrmExcusePermit
    Inherits System.Windows.Forms.Form

    Private Sub LoadExcusePermit()
        ' Nothing is loaded until LoadStartScreen has pointed the aliases at one tab's controls.
        If Not IsNothing(tvStudents_In_Out) Then
            ' Only the "_In" tab gets the three-choice combo; IDs run 1 to 3 in the order of
            ' Items, so the stored Justified value selects the matching text later.
            If dgvStudents_In_Out.Name <> dgvStudents.Name Then
                Dim DT As New DataTable
                DT.Columns.Add("ID", Type.GetType("System.Int32"))
                DT.Columns.Add("Χαρακτηρισμός", Type.GetType("System.String"))
                Dim Items() As String = New String() {"Δικαιολογημένη", "Αδικαιολόγητη", "Εκκρεμεί"}
                Dim cnt As Integer = Items.Count
                For i As Integer = 1 To cnt
                    Dim MyRow As DataRow = DT.NewRow
                    MyRow("ID") = i
                    MyRow("Χαρακτηρισμός") = Items(i - 1)
                    DT.Rows.Add(MyRow)
                Next
                cbJustify_In.DataSource = DT
                cbJustify_In.ValueMember = "ID"
                cbJustify_In.DisplayMember = "Χαρακτηρισμός"
            End If
            Dim SQL As String
            Dim RS As DataTable
            ' The tree is rebuilt before any record is read, because CheckOnLoad below ticks nodes
            ' in this fresh tree.
            TreeViewFill()
            ' An ID of -1 means a new permit: the fields are reset rather than read from the
            ' database.
            If tblExcusePermitID = -1 Then
                GroupID = -1
                ' The loop runs RowCount times and always removes index 0, so every row goes while
                ' the remaining rows shift down.
                Dim Count As Integer = dgvStudents_In_Out.RowCount - 1
                For i As Integer = 0 To Count
                    dgvStudents_In_Out.Rows.RemoveAt(0)
                Next
                txtReason_In_Out.Text = ""
                Dim DT As Date = GetDateTimeFromSQLServer()
                dtpLeaveDateTime_Date_In_Out.Value = DT
                dtpLeaveDateTime_Time_In_Out.Value = DT
                If dgvStudents_In_Out.Name = dgvStudents.Name Then
                    ' On the first tab the return time defaults to 13:35:00 on the server's
                    ' current date.
                    dtpReturnDateTime.Value = GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") & " 13:35:00"
                End If
                rtbContactDetails_In_Out.Text = ""
            Else
                'Load Selected Id
                If dgvStudents_In_Out.Name = dgvStudents.Name Then
                    SQL = "SELECT StudentID, AM, Reason, LeaveDateTime, ReturnDateTime, TeacherName, CurrentDateTime, GroupID" _
                            & " FROM tblExcusePermit" _
                            & " WHERE tblExcusePermitID=" & tblExcusePermitID

                    RS = RunSqlAccessR(SQL)
                    ' When opened as a group, the first query is used only to find the GroupID,
                    ' and every row of that group is then fetched so that all of its students get
                    ' ticked.
                    If OpenAsGroup Then
                        GroupID = CInt(RS.Rows(0)("GroupID"))
                        SQL = "SELECT StudentID, AM, Reason, LeaveDateTime, ReturnDateTime, TeacherName, CurrentDateTime, GroupID" _
                                & " FROM tblExcusePermit" _
                                & " WHERE GroupID=" & GroupID

                        RS = RunSqlAccessR(SQL)
                    End If
                Else
                    SQL = "SELECT StudentID, AM, Reason, LeaveDateTime, TeacherName, CurrentDateTime, GroupID, Justified" _
                            & " FROM tblExcusePermit_In" _
                            & " WHERE tblExcusePermit_InID=" & tblExcusePermitID

                    RS = RunSqlAccessR(SQL)
                    If OpenAsGroup Then
                        GroupID = CInt(RS.Rows(0)("GroupID"))
                        SQL = "SELECT StudentID, AM, Reason, LeaveDateTime, TeacherName, CurrentDateTime, GroupID, Justified" _
                                & " FROM tblExcusePermit_In" _
                                & " WHERE GroupID=" & GroupID

                        RS = RunSqlAccessR(SQL)
                    End If
                End If
                ' The array grows by one slot per row; for example, with one AM held, ReDim
                ' Preserve AMs(1) gives two slots and the new AM goes into index 1.
                Dim AMs() As String = Nothing
                For Each RSR As DataRow In RS.Rows
                    If IsNothing(AMs) Then
                        ReDim AMs(0)
                        AMs(0) = RSR("AM")
                    Else
                        ReDim Preserve AMs(AMs.Length)
                        AMs(AMs.Length - 1) = RSR("AM")
                    End If
                Next
                CheckOnLoad(AMs)
                ' Reason, leave time and return time or justification come from the first row
                ' only, so a group's rows are taken to share them.
                txtReason_In_Out.Text = RS.Rows(0)("Reason")
                dtpLeaveDateTime_Date_In_Out.Value = RS.Rows(0)("LeaveDateTime")
                dtpLeaveDateTime_Time_In_Out.Value = RS.Rows(0)("LeaveDateTime")
                If dgvStudents_In_Out.Name = dgvStudents.Name Then
                    dtpReturnDateTime.Value = RS.Rows(0)("ReturnDateTime")
                Else
                    cbJustify_In.SelectedValue = RS.Rows(0)("Justified")
                End If
                'End load selected id
            End If
            ' Expansion runs after CheckOnLoad so that the branches holding the ticked students
            ' are opened.
            ExpandNodes()
            If dgvStudents_In_Out.Name = dgvStudents.Name Then
                SQL = "SELECT Distinct Reason FROM tblExcusePermit"
                RS = RunSqlAccessR(SQL)
            Else
                SQL = "SELECT Distinct Reason FROM tblExcusePermit_In"
                RS = RunSqlAccessR(SQL)
            End If

            ' Suggestions are rebuilt from the distinct reasons already stored in the table that
            ' belongs to the active tab.
            txtReason_In_Out.AutoCompleteCustomSource.Clear()
            txtReason_In_Out.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            txtReason_In_Out.AutoCompleteSource = AutoCompleteSource.CustomSource
            txtReason_In_Out.AutoCompleteCustomSource.AddRange(RS.Rows.Cast(Of DataRow).Select(Function(row) CStr(row("Reason"))).ToArray())
            ' The dirty-tracking calls come after every field has been filled, so the values
            ' loaded above come before them.
            ClearSetIsDirty()
            AddDirtyEvent(Me)
            SavePermitDisabled = False
        End If

    End Sub

    Private Sub FrmExcusePermit_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadStartScreen()
    End Sub
    ''' <summary>
    ''' Each block sets all aliases and the column-name fields before calling LoadExcusePermit,
    ''' which reads nothing but these aliases; the second block selects the "_In" controls and
    ''' names.
    ''' </summary>
    Private Sub LoadStartScreen()
        If TabControl1.TabPages("TabPage1").Visible Then
            tvStudents_In_Out = tvStudents
            dgvStudents_In_Out = dgvStudents
            txtReason_In_Out = txtReason
            dtpLeaveDateTime_Date_In_Out = dtpLeaveDateTime_Date
            dtpLeaveDateTime_Time_In_Out = dtpLeaveDateTime_Time
            rtbContactDetails_In_Out = rtbContactDetails
            ch_ID = "ID" : ch_AM = "AM" : ch_LastName = "LastName" : ch_FirstName = "FirstName" : ch_stClass = "stClass"
            LoadExcusePermit()
        End If
        If TabControl1.TabPages("TabPage2").Visible Then
            tvStudents_In_Out = tvStudents_In
            dgvStudents_In_Out = dgvStudents_In
            txtReason_In_Out = txtReason_In
            dtpLeaveDateTime_Date_In_Out = dtpLeaveDateTime_Date_In
            dtpLeaveDateTime_Time_In_Out = dtpLeaveDateTime_Time_In
            rtbContactDetails_In_Out = rtbContactDetails_In
            ch_ID = "ID_In" : ch_AM = "AM_In" : ch_LastName = "LastName_In" : ch_FirstName = "FirstName_In" : ch_stClass = "stClass_In"
            LoadExcusePermit()
        End If
    End Sub
    ''' <summary>
    ''' Expands the root, then every ancestor of each checked node at depth three; those are
    ''' students under class nodes, so alphabetical leaves never cause expansion.
    ''' </summary>
    Private Sub ExpandNodes()
        If tvStudents_In_Out.Nodes.Count > 0 Then
            tvStudents_In_Out.Nodes(0).Expand()
            For Each tvn1 As TreeNode In tvStudents_In_Out.Nodes(0).Nodes
                For Each tvn2 As TreeNode In tvn1.Nodes
                    For Each tvn3 As TreeNode In tvn2.Nodes
                        If tvn3.Checked Then
                            Dim tvn As TreeNode = tvn3
                            Do Until IsNothing(tvn.Parent)
                                tvn.Parent.Expand()
                                tvn = tvn.Parent
                            Loop
                        End If
                    Next
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Counts checked depth-three nodes, which are class-branch students only, so a student
    ''' mirrored into the alphabetical branch is counted once.
    ''' </summary>
    Private Function CountStudents()
        Dim n As Integer = 0
        tvStudents_In_Out.Nodes(0).Expand()
        For Each tvn1 As TreeNode In tvStudents_In_Out.Nodes(0).Nodes
            For Each tvn2 As TreeNode In tvn1.Nodes
                For Each tvn3 As TreeNode In tvn2.Nodes
                    If tvn3.Checked Then n = n + 1
                Next
            Next
        Next
        Return n
    End Function
    ''' <summary>
    ''' Ticks each class-branch student leaf whose text before the first space is in AMs; setting
    ''' Checked raises AfterCheck, which mirrors the tick into the alphabetical branch and updates
    ''' the parents.
    ''' </summary>
    Private Sub CheckOnLoad(AMs() As String)
        For Each tvn1 As TreeNode In tvStudents_In_Out.Nodes
            For Each tvn2 As TreeNode In tvn1.Nodes
                For Each tvn3 As TreeNode In tvn2.Nodes
                    For Each tvn4 As TreeNode In tvn3.Nodes
                        If AMs.Contains(Microsoft.VisualBasic.Left(tvn4.Text, InStr(tvn4.Text, " ") - 1)) Then
                            tvn4.Checked = True
                        End If
                    Next
                Next
            Next
        Next
    End Sub
    Private Sub SetStudentCountMessage()
        Dim s As Integer = CountStudents()
        If s = 0 Then
            Me.lblSelectedStudents.Text = "Δεν έχετε επιλέξει κανένα μαθητή"
        Else
            Me.lblSelectedStudents.Text = "Έχετε επιλέξει " & s & " μαθητές/τριες."
        End If
    End Sub
    ''' <summary>
    ''' Root index k stays 0 throughout; j is the index of the current grade node under the root.
    ''' </summary>
    Private Sub TreeViewFill()
        Me.Cursor = Cursors.WaitCursor
        Dim SQL As String
        Dim RS As DataTable
        Dim k As Integer = 0
        Dim j As Integer
        tvStudents_In_Out.BeginUpdate()
        tvStudents_In_Out.Nodes.Clear()
        'Classes
        j = 0
        ' Each pass of the loop below takes the first character of the first remaining class, adds
        ' one grade node for it and removes every class starting with that character. For example,
        ' A1, A2 and B1 give grade A with A1 and A2, then grade B with B1, so the loop ends once
        ' the table is empty.
        SQL = "SELECT DISTINCT(Class) FROM Students WHERE AM<>" & AM_Kanenas & " AND LEN(AM)<=" & AM_Length & ""
        RS = RunSqlAccessR(SQL)
        j = 0
        Do While RS.Rows.Count > 0
            Dim Klasi As String = Microsoft.VisualBasic.Left(RS.Rows(0)("Class"), 1)
            If j = 0 Then tvStudents_In_Out.Nodes.Add("Όλοι οι Μαθητές")
            tvStudents_In_Out.Nodes(k).Nodes.Add("Τάξη " & Klasi)
            ' The LINQ query runs over a copy, so removing rows from RS inside the loop does not
            ' disturb the enumeration.
            Dim DvClasses As DataTable = RS.Copy
            Dim tt = From classes In DvClasses Where classes("Class").ToString().StartsWith(Klasi) Select classes("Class")
            ' ms is the index of the class node just added under the current grade node.
            Dim ms As Integer = 0
            For Each tc As String In tt
                tvStudents_In_Out.Nodes(k).Nodes(j).Nodes.Add(tc)
                Dim tcr = RS.Select("Class = '" & tc.Replace("'", "''") & "'")
                For Each tr In tcr
                    RS.Rows.Remove(tr)
                Next
                SQL = "SELECT Students.AM, LastName, FirstName" _
                    & " FROM Students" _
                    & " WHERE Class='" & tc.Replace("'", "''") & "' ORDER BY LastName, FirstName, Students.AM"
                Dim Klasi_Dt As DataTable = RunSqlAccessR(SQL)
                For Each KlasiDR As DataRow In Klasi_Dt.Rows
                    Dim stm As String = KlasiDR("AM") & " " & KlasiDR("LastName") & " " & KlasiDR("FirstName")
                    tvStudents_In_Out.Nodes(k).Nodes(j).Nodes(ms).Nodes.Add(stm)
                Next
                ms = ms + 1
            Next
            'Increase j
            j = j + 1
        Loop
        'Classes

        'Alphabetically
        If j = 0 Then tvStudents_In_Out.Nodes.Add("Όλοι οι Μαθητές")
        ' The alphabetical node's index equals j, the number of grade nodes already added, so
        ' Nodes(j) below addresses it.
        tvStudents_In_Out.Nodes(k).Nodes.Add("Αλφαβητικά")
        SQL = "SELECT Students.AM, LastName, FirstName, Class" _
            & " FROM Students" _
            & " WHERE AM<>'" & AM_Kanenas & "' AND len(AM)<=" & AM_Length & " ORDER BY LastName, FirstName, Students.AM"
        RS = RunSqlAccessR(SQL)
        For Each RSR As DataRow In RS.Rows
            Dim stm As String = RSR("AM") & " " & RSR("LastName") & " " & RSR("FirstName") & " (" & RSR("Class") & ")"
            tvStudents_In_Out.Nodes(k).Nodes(j).Nodes.Add(stm)
        Next
        'Alphabetically
        k = k + 1
        tvStudents_In_Out.EndUpdate()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' CallsCount tracks nesting, because setting Checked in code re-enters this handler; only the
    ''' outermost call, when the count drops back to 0, refreshes the label and the grid.
    ''' </summary>
    Private Sub TvStudents_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles tvStudents.AfterCheck, tvStudents_In.AfterCheck
        CallsCount += 1
        If Not Me.Cursor = Cursors.WaitCursor Then
            Me.Cursor = Cursors.WaitCursor
        End If
        'All Students
        If e.Node.Text = "Όλοι οι Μαθητές" Then
            For Each tn1 As TreeNode In e.Node.Nodes
                If tn1.Text = "Αλφαβητικά" Then
                    ' The handler is detached while the alphabetical node is set, so that
                    ' assignment alone starts no cascade of its own.
                    RemoveHandler tvStudents_In_Out.AfterCheck, AddressOf TvStudents_AfterCheck
                    tn1.Checked = e.Node.Checked
                    AddHandler tvStudents_In_Out.AfterCheck, AddressOf TvStudents_AfterCheck
                End If
            Next
        End If
        'All Students
        If e.Node.Nodes.Count > 0 Then
            ' A node with children passes its state to each child, and every child raises this
            ' handler again, so the change reaches the leaves.
            For Each tn1 As TreeNode In e.Node.Nodes
                tn1.Checked = e.Node.Checked
            Next
        Else
            Dim tn As TreeNode = e.Node
            ' Students are matched across branches by the text before the first space in the leaf.
            Dim tnL3 As String = Microsoft.VisualBasic.Left(tn.Text, InStr(tn.Text, " ") - 1)
            ' With no great-grandparent the leaf sits at depth two, so it is an alphabetical leaf
            ' and its twin is searched for among the class-branch students at depth three.
            If IsNothing(tn.Parent.Parent.Parent) Then
                For Each tn1 As TreeNode In tvStudents_In_Out.Nodes(0).Nodes
                    For Each tn2 As TreeNode In tn1.Nodes
                        For Each tn3 As TreeNode In tn2.Nodes
                            Dim tnL31 As String = Microsoft.VisualBasic.Left(tn3.Text, InStr(tn3.Text, " ") - 1)
                            If tnL3 = tnL31 Then
                                ' Only differing nodes are set; when the twin's own handler looks
                                ' back, it finds this leaf already equal and stops, so the
                                ' mirroring ends there.
                                If Not tn3.Checked = tn.Checked Then
                                    tn3.Checked = tn.Checked
                                End If
                            End If
                        Next
                    Next
                Next
            Else
                ' A class-branch leaf looks for its twin among the root's grandchildren that have
                ' no children, which is where the alphabetical leaves sit.
                For Each tn1 As TreeNode In tvStudents_In_Out.Nodes(0).Nodes
                    For Each tn2 As TreeNode In tn1.Nodes
                        If tn2.Nodes.Count = 0 Then
                            Dim tnL31 As String = Microsoft.VisualBasic.Left(tn2.Text, InStr(tn2.Text, " ") - 1)
                            If tnL3 = tnL31 Then
                                If Not tn2.Checked = tn.Checked Then
                                    tn2.Checked = tn.Checked
                                End If
                            End If
                        End If
                    Next
                Next
            End If
        End If
        ' Walks up the ancestors with the handler detached, so parent changes do not cascade back
        ' down. An unchecked node unchecks its parent, and a parent whose children are all checked
        ' becomes checked. For example, unchecking one student clears its class, grade and root,
        ' and rechecking it restores each level whose children are then all checked.
        Dim dtn As TreeNode = e.Node
        Do Until IsNothing(dtn.Parent)
            If Not dtn.Checked Then
                RemoveHandler tvStudents_In_Out.AfterCheck, AddressOf TvStudents_AfterCheck
                dtn.Parent.Checked = False
                AddHandler tvStudents_In_Out.AfterCheck, AddressOf TvStudents_AfterCheck
            End If
            Dim AllCheck As Boolean = True
            For Each ntn As TreeNode In dtn.Parent.Nodes
                AllCheck = AllCheck And ntn.Checked
            Next
            If AllCheck Then
                RemoveHandler tvStudents_In_Out.AfterCheck, AddressOf TvStudents_AfterCheck
                dtn.Parent.Checked = True
                AddHandler tvStudents_In_Out.AfterCheck, AddressOf TvStudents_AfterCheck
            End If
            dtn = dtn.Parent
        Loop
        CallsCount -= 1
        If CallsCount = 0 Then
            SetStudentCountMessage()
            DgvStudentsAddRemove()
        End If
        Me.Cursor = Cursors.Default
    End Sub
End Class
