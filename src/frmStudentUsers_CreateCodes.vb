' Manages the verification codes that link students, and optionally teachers, to user accounts. A
' tree of students grouped by grade and class, plus a flat alphabetical list, lets the user tick
' students. The buttons then insert rows into tblStudentUsers_UserMappings: a new code per entry,
' one shared code, one code per sibling group, or a teacher's user ID. The grid shows every
' mapping joined to its user or teacher, colored by e-mail verification, and is reloaded after
' each insert or delete while keeping the selected student. Deletes also remove student users left
' with no mapping and reseed empty identity tables, and selected codes can be printed one sheet
' each or sent by SMS.
Imports System.Text
Public Class frmStudentUsers_CreateCodes

    ''' <summary>
    ''' Number of selected grid rows already handled by printing; PrintDocument2_PrintPage skips
    ''' rows up to this count and stores its position here before asking for another page, and
    ''' PrintInstructions and BeginPrint reset it to 0.
    ''' </summary>
    Dim LastRec As Integer = 0

    ''' <summary>
    ''' AM of the grid's current row, saved before a reload so RestorePreviouslySelectedStudent can
    ''' reselect it; an empty value means there is nothing to restore.
    ''' </summary>
    Dim PreviouslySelectedAM As String = ""

    ''' <summary>
    ''' Cleanup runs before any fill so the tree, grid and teacher list never show mappings or users
    ''' that RemoveNonExistingUsers deletes.
    ''' </summary>
    Private Sub FrmStudentUsers_CreateCodes_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        RemoveUserWithID0()

        RemoveNonExistingUsers()

        TreeViewFill()

        DgvStudentUserCodesFill()

        CbLoadTeachers()

    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal or a
    ''' DataTable.Select filter, e.g. O'Neil becomes O''Neil; Nothing and DBNull become an empty
    ''' string.
    ''' </summary>
    Private Function SqlEscape(Value As Object) As String

        Return Replace(Convert.ToString(Value), "'", "''")

    End Function

    ''' <summary>
    ''' Acts only when tblStudentUsers is empty: it inserts a throwaway row and deletes it at once,
    ''' so the table is left empty but the first identity value handed out has been used by a row
    ''' that no longer exists.
    ''' </summary>
    Private Sub RemoveUserWithID0()

        Dim SQL As String = "SELECT COUNT(*) AS NoOfUsers FROM tblStudentUsers"

        Dim dt As DataTable = RunSqlAccessR(SQL, -10, 0)

        ' An empty result and a zero count are both treated as an empty table.
        If dt.Rows.Count = 0 OrElse dt.Rows(0)("NoOfUsers") = 0 Then

            Dim NewUserID As Integer = -1

            SQL = "INSERT INTO tblStudentUsers (StudentUserName) VALUES ('test')"

            ' NewUserID starts at -1 and is passed to RunSqlAccessR; the DELETE below uses
            ' whatever value it holds afterwards to find the inserted row.
            RunSqlAccessR(SQL, NewUserID, 0)

            SQL = "DELETE FROM tblStudentUsers WHERE tblStudentUsersID=" & NewUserID

            RunSqlAccessR(SQL, -10, 0)

        End If

    End Sub

    ''' <summary>
    ''' Removes mappings whose user no longer exists, then student users that no mapping refers to.
    ''' Mappings with a null UserID, which is how CreateStudentUserCode inserts new codes, are kept
    ''' by every statement.
    ''' </summary>
    Private Sub RemoveNonExistingUsers()

        ' Student mappings (isTeacher=0) refer to tblStudentUsers.
        Dim SQL As String = "DELETE FROM [tblStudentUsers_UserMappings] WHERE UserID IS NOT Null AND UserID NOT IN (SELECT [tblStudentUsersID] FROM [tblStudentUsers]) AND isTeacher=0"

        Dim dt As DataTable = RunSqlAccessR(SQL, -10, 0)

        ' Teacher mappings (isTeacher=1) refer to tblUsers instead, so they are checked against
        ' that table.
        SQL = "DELETE FROM [tblStudentUsers_UserMappings] WHERE UserID IS NOT Null AND UserID NOT IN (SELECT UsersID FROM tblUsers) AND isTeacher=1"

        dt = RunSqlAccessR(SQL, -10, 0)

        ' The IS NOT NULL filter in the subquery matters: in standard SQL a NOT IN list that
        ' contains a NULL matches no row, so without it nothing would be deleted while any
        ' unredeemed code existed. The subquery takes UserIDs from both student and teacher
        ' mappings.
        SQL = "DELETE FROM tblStudentUsers WHERE tblStudentUsersID NOT IN (SELECT UserID FROM tblStudentUsers_UserMappings WHERE UserID is not NULL) "

        dt = RunSqlAccessR(SQL, -10, 0)

    End Sub

    ''' <summary>
    ''' Fills the teacher picker from the in-memory Teachers_ and tblUsers_ tables joined on PMP =
    ''' UserPMP; teachers with no matching user row are left out. The display is the full name and
    ''' the value is the UsersID later written into teacher mappings.
    ''' </summary>
    Private Sub CbLoadTeachers()

        Dim q = From Teachers In Teachers_
                Join Users In tblUsers_
                On Teachers("PMP") Equals Users("UserPMP")
                Select New With {.UsersID = Users("UsersID"), .FullName = Teachers("FullName")}

        Dim dt As New DataTable()
        dt.Columns.Add("FullName", Type.[GetType]("System.String"))
        dt.Columns.Add("UsersID", Type.[GetType]("System.Int32"))

        For Each contact In q

            Dim dr As DataRow = dt.NewRow()

            dr("FullName") = contact.FullName
            dr("UsersID") = contact.UsersID

            dt.Rows.Add(dr)

        Next

        cmbTeachers.DataSource = dt
        cmbTeachers.DisplayMember = "FullName"
        cmbTeachers.ValueMember = "UsersID"
        ' Starts with no selection so SelectedValue stays Nothing and BtnCreateForTeacher_Click
        ' refuses to run until a teacher is picked.
        cmbTeachers.SelectedIndex = -1

    End Sub

    ''' <summary>
    ''' Builds the tree under one root: a grade node per distinct first character of the class name,
    ''' class nodes under it and the class's students under those, then an alphabetical node with
    ''' every student listed flat with the class in brackets. Student node text always begins with
    ''' the AM followed by a space, which the check handler and GetSelectedStudents rely on to
    ''' extract the AM.
    ''' </summary>
    Private Sub TreeViewFill()

        Cursor = Cursors.WaitCursor

        Dim SQL As String

        Dim StudentNodeID As Integer = 0

        tvStudents.BeginUpdate()

        tvStudents.Nodes.Clear()

        Dim nLastClass As Integer = 0

        ' Only class names are read here; the list is consumed row by row in the loop below.
        SQL = "SELECT DISTINCT(Class) FROM Students WHERE AM<>" & AM_Kanenas & " AND LEN(AM)<=" & AM_Length & ""

        Dim dtClasses As DataTable = RunSqlAccessR(SQL, -10, 0)

        nLastClass = 0

        ' Each pass takes the first remaining class, groups every class sharing its first
        ' character, and removes those rows, so the loop ends once every class is placed. Example:
        ' classes A1, A2, B1 give grade node A (index 0) with A1 and A2, then grade node B (index
        ' 1) with B1.
        Do Until dtClasses.Rows.Count = 0

            ' The root is created only on the first pass, so an empty class list leaves it to the
            ' fallback after the loop.
            If nLastClass = 0 Then tvStudents.Nodes.Add("Όλοι οι Μαθητές")

            Dim LeftName As String = Strings.Left(dtClasses.Rows(0)("Class"), 1)

            tvStudents.Nodes(StudentNodeID).Nodes.Add("Τάξη " & LeftName)

            ' The query runs over a copy because matching rows are removed from dtClasses inside
            ' the loop.
            Dim temp As DataTable = dtClasses.Copy

            Dim q = From classes In temp Where Strings.Left(classes("Class"), 1) = LeftName Select classes("Class")

            ' cntr is the index of the class node just added under the current grade node, used to
            ' attach that class's students.
            Dim cntr As Integer = 0

            For Each ClassName As String In q

                tvStudents.Nodes(StudentNodeID).Nodes(nLastClass).Nodes.Add(ClassName)

                ' Removing every row of this class from dtClasses is what moves the outer loop
                ' forward.
                For Each dr As DataRow In dtClasses.Select("Class = '" & SqlEscape(ClassName) & "'")

                    dtClasses.Rows.Remove(dr)

                Next

                ' Students of one class sorted by surname, first name and AM; the node text is AM,
                ' surname and first name.
                SQL = "SELECT Students.AM, LastName, FirstName " &
                           "FROM Students " &
                           "WHERE Class='" & SqlEscape(ClassName) & "' ORDER BY LastName, FirstName, Students.AM"

                Dim dt As DataTable = RunSqlAccessR(SQL, -10, 0)

                For Each dr As DataRow In dt.Rows

                    Dim StudentName As String = dr("AM") & " " & dr("LastName") & " " & dr("FirstName")
                    tvStudents.Nodes(StudentNodeID).Nodes(nLastClass).Nodes(cntr).Nodes.Add(StudentName)
                Next

                cntr = cntr + 1

            Next

            ' nLastClass is the index of the next grade node; after the loop it equals the number
            ' of grade nodes, which is the index the alphabetical node receives below.
            nLastClass = nLastClass + 1

        Loop

        ' Ensures a root exists even when no class rows were returned.
        If tvStudents.Nodes.Count = 0 Then tvStudents.Nodes.Add("Όλοι οι Μαθητές")

        tvStudents.Nodes(StudentNodeID).Nodes.Add("Αλφαβητικά")

        ' The alphabetical list uses the same AM filters as the class query and adds the class in
        ' brackets to each name.
        SQL = "SELECT Students.AM, LastName, FirstName, Class " &
                           "FROM Students" &
                           " WHERE AM<>'" & AM_Kanenas & "' AND len(AM)<=" & AM_Length & " ORDER BY LastName, FirstName, Students.AM"

        Dim AllStudents As DataTable = RunSqlAccessR(SQL, -10, 0)

        For Each dr As DataRow In AllStudents.Rows

            Dim StudentName As String = dr("AM") & " " & dr("LastName") & " " & dr("FirstName") & " (" & dr("Class") & ")"

            tvStudents.Nodes(StudentNodeID).Nodes(nLastClass).Nodes.Add(StudentName)

        Next

        StudentNodeID = StudentNodeID + 1


        ' BeginUpdate and EndUpdate suppress redrawing while the nodes are added.
        tvStudents.EndUpdate()

        Cursor = Cursors.[Default]

    End Sub

    ''' <summary>
    ''' Keeps ticks consistent: ticking a node with children ticks all descendants, ticking a
    ''' student mirrors the tick onto the same AM in the other list (class tree or alphabetical),
    ''' and every change is pushed up so a parent is ticked only when all its children are. The
    ''' handler is detached around parent updates so those writes do not cascade back down.
    ''' </summary>
    Private Sub TvStudents_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles tvStudents.AfterCheck

        Cursor = Cursors.WaitCursor

        ' The alphabetical node is set with the handler detached, so this assignment does not
        ' itself cascade.
        If e.Node.Text = "Όλοι οι Μαθητές" Then

            For Each Nd As TreeNode In e.Node.Nodes

                If Nd.Text = "Αλφαβητικά" Then

                    RemoveHandler tvStudents.AfterCheck, AddressOf TvStudents_AfterCheck

                    Nd.Checked = e.Node.Checked

                    AddHandler tvStudents.AfterCheck, AddressOf TvStudents_AfterCheck

                End If

            Next

        End If

        ' Each child assignment raises AfterCheck again while the handler is attached, so the
        ' change recurses to every descendant and each student leaf runs the mirroring branch.
        If e.Node.Nodes.Count > 0 Then

            For Each Nd As TreeNode In e.Node.Nodes
                Nd.Checked = e.Node.Checked
            Next

        Else

            Dim SelectedNode As TreeNode = e.Node
            ' The AM is the text before the first space of the student node.
            Dim selectedNodeText As String = Strings.Left(SelectedNode.Text, InStr(SelectedNode.Text, " ") - 1)

            ' A leaf with no great-grandparent sits at depth 2 (root, alphabetical node, student)
            ' and is mirrored onto depth-3 leaves of the class tree (root, grade, class, student);
            ' otherwise it is a class-tree student and is mirrored onto depth-2 leaves.
            If IsNothing(SelectedNode.Parent.Parent.Parent) Then

                For Each Nd As TreeNode In tvStudents.Nodes(0).Nodes

                    For Each subNd As TreeNode In Nd.Nodes

                        For Each subsubNd As TreeNode In subNd.Nodes

                            Dim currentNodeText As String = Strings.Left(subsubNd.Text, InStr(subsubNd.Text, " ") - 1)
                            If selectedNodeText = currentNodeText Then
                                ' Writing only when the value differs stops the mirror from
                                ' bouncing back: the mirrored node's own AfterCheck finds its twin
                                ' already equal.
                                If subsubNd.Checked <> SelectedNode.Checked Then
                                    subsubNd.Checked = SelectedNode.Checked
                                End If
                            End If

                        Next

                    Next

                Next

            Else

                For Each Nd As TreeNode In tvStudents.Nodes(0).Nodes

                    For Each subNd As TreeNode In Nd.Nodes

                        ' Only childless nodes at depth 2 are compared, which are the alphabetical
                        ' entries; class nodes at that depth have students under them.
                        If subNd.Nodes.Count = 0 Then

                            Dim currentNodeText As String = Strings.Left(subNd.Text, InStr(subNd.Text, " ") - 1)

                            If selectedNodeText = currentNodeText Then
                                If subNd.Checked <> SelectedNode.Checked Then
                                    subNd.Checked = SelectedNode.Checked
                                End If
                            End If

                        End If

                    Next

                Next

            End If

        End If

        ' Walks from the changed node up to the root. Example: unticking one student silently
        ' unticks its class, grade and root; ticking the last unticked student of a class ticks
        ' the class, and the grade too if all its classes are now ticked.
        Dim Nd1 As TreeNode = e.Node

        Do Until IsNothing(Nd1.Parent)

            If Nd1.Checked = False Then

                ' The parent is cleared with the handler detached, otherwise its AfterCheck would
                ' untick all of its other children.
                RemoveHandler tvStudents.AfterCheck, AddressOf TvStudents_AfterCheck
                Nd1.Parent.Checked = False
                AddHandler tvStudents.AfterCheck, AddressOf TvStudents_AfterCheck

            End If


            Dim bChecked As Boolean = True

            For Each Nd2 As TreeNode In Nd1.Parent.Nodes

                ' And does not short-circuit, but the result is the same: True only when every
                ' sibling is ticked.
                bChecked = bChecked And Nd2.Checked

            Next

            If bChecked = True Then

                RemoveHandler tvStudents.AfterCheck, AddressOf TvStudents_AfterCheck
                Nd1.Parent.Checked = True
                AddHandler tvStudents.AfterCheck, AddressOf TvStudents_AfterCheck

            End If

            Nd1 = Nd1.Parent

        Loop

        ' The label is refreshed after every check change, including each recursive one.
        SetStudentCountMessage()

        Cursor = Cursors.[Default]

    End Sub

    ''' <summary>
    ''' Returns True when the node or any descendant is ticked, returning at once when the node or a
    ''' direct child is ticked; otherwise it ORs the recursive results of the children.
    ''' </summary>
    Private Function AtLeastOneNodeChecked(tv As TreeNode)

        Dim subNodeChecked As Boolean = False
        Dim AnyNodeChecked As Boolean = False

        If tv.Checked = True Then
            AnyNodeChecked = True
            Return True
        End If

        If tv.Nodes.Count > 0 Then

            For Each Nd As TreeNode In tv.Nodes

                If Nd.Checked = True Then
                    AnyNodeChecked = True
                    Return True
                End If

                AnyNodeChecked = AnyNodeChecked Or AtLeastOneNodeChecked(Nd)

            Next

        End If

        Return AnyNodeChecked Or subNodeChecked

    End Function


    ''' <summary>
    ''' The label shows either that no student is selected or the count from CountStudents.
    ''' </summary>
    Private Sub SetStudentCountMessage()

        Dim StudentCount As Integer = CountStudents()

        If StudentCount = 0 Then
            lblSelectedStudents.Text = "Δεν έχετε επιλέξει κανένα μαθητή"
        Else
            lblSelectedStudents.Text = "Έχετε επιλέξει " & StudentCount & " μαθητές/τριες."
        End If

    End Sub

    ''' <summary>
    ''' Counts ticked nodes three levels below the root, which are the class-tree students only;
    ''' alphabetical entries sit one level higher and have no children, so mirrored students are not
    ''' counted twice.
    ''' </summary>
    Private Function CountStudents()

        Dim AllStudentsCount As Integer = 0

        ' Expanding the root shows the grade and alphabetical nodes and does not affect the count.
        tvStudents.Nodes(0).Expand()

        For Each ClassNode As TreeNode In tvStudents.Nodes(0).Nodes

            For Each TypeNode As TreeNode In ClassNode.Nodes

                For Each StudentNode As TreeNode In TypeNode.Nodes

                    If StudentNode.Checked Then AllStudentsCount = AllStudentsCount + 1

                Next

            Next

        Next

        Return AllStudentsCount

    End Function

    ''' <summary>
    ''' Recursively collects the AMs of ticked leaves below node, growing the array by one element
    ''' each time, and returns it; the result is Nothing when no leaf is ticked. A student ticked in
    ''' both lists appears once because duplicates are skipped. Example: ticking class A1 with
    ''' students 101 and 102 yields {101, 102}, and their alphabetical twins add nothing.
    ''' </summary>
    Private Function GetSelectedStudents(AMs As String(), node As TreeNode)

        For Each Nd As TreeNode In node.Nodes

            If Nd.Nodes.Count > 0 Then

                ' The returned array replaces the local one because ReDim inside the call creates
                ' a new array.
                AMs = GetSelectedStudents(AMs, Nd)

            Else

                If Nd.Checked Then

                    Dim AM As String = Strings.Left(Nd.Text, InStr(Nd.Text, " ") - 1)

                    If IsNothing(AMs) Then

                        ReDim AMs(0)

                        AMs(AMs.Count - 1) = AM

                    Else

                        If AMs.Contains(AM) = False Then

                            ' ReDim Preserve to the current Count makes room for exactly one more
                            ' element at the end.
                            ReDim Preserve AMs(AMs.Count)

                            AMs(AMs.Count - 1) = AM

                        End If

                    End If

                End If

            End If

        Next

        Return AMs

    End Function

    ''' <summary>
    ''' Reloads the grid from both kinds of mapping and reselects the student that was current
    ''' before the reload; every insert or delete calls it so the grid matches the tables.
    ''' </summary>
    Private Sub DgvStudentUserCodesFill()

        StorePreviouslySelectedStudent()

        ' First half: student mappings left-joined to tblStudentUsers, so codes not yet linked to
        ' a user still appear with empty user fields. Second half: teacher mappings joined to
        ' tblUsers and Teachers, with blank surname and relation and EmailVerified set to 1. The
        ' Greek aliases become the column headers and the names other methods use to read cells.
        Dim SQL As String = "SELECT tblStudentUsers_UserMappingsID, StudentAM AS ΑΜ, FirstName AS [Όνομα Μαθητή], LastName AS [Επίθετο Μαθητή], Class AS Τμήμα, isTeacher AS Καθηγητής, UserID, StudentVerificationPassPhrase AS [Κωδικός Επαλήθευσης], tblStudentUsers_UserMappings.StudentID, StudentUserName AS [Όνομα Χρήστη], StudentPassword AS [Κωδικός Πρόσβασης], StudentFirstName AS [Όνομα], StudentLastName AS [Επίθετο], RelationToStudent AS Σχέση, EmailVerified " &
                        "FROM tblStudentUsers_UserMappings LEFT JOIN tblStudentUsers on userid=tblStudentUsersID " &
                        "JOIN Students on Students.StudentID=tblStudentUsers_UserMappings.StudentID  " &
                        "WHERE isTeacher=0 " &
                        "UNION " &
                        "SELECT tblStudentUsers_UserMappingsID, StudentAM AS ΑΜ, FirstName AS [Όνομα Μαθητή], LastName AS [Επίθετο Μαθητή], Class AS Τμήμα, isTeacher AS Καθηγητής, UserID, StudentVerificationPassPhrase AS [Κωδικός Επαλήθευσης], tblStudentUsers_UserMappings.StudentID, UserName AS [Όνομα Χρήστη], userPassword AS [Κωδικός Πρόσβασης], FullName AS [Όνομα], '' AS [Επίθετο], '' AS Σχέση, iif(isTeacher=1,1,0) AS EmailVerified " &
                        "FROM tblStudentUsers_UserMappings LEFT JOIN tblUsers on userid=UsersID " &
                        "JOIN Students on Students.StudentID=tblStudentUsers_UserMappings.StudentID " &
                        "JOIN Teachers on PMP=userPMP " &
                        "WHERE isTeacher=1 " &
                        "ORDER BY Class, LastName, FirstName"

        Dim dt As DataTable = RunSqlAccessR(SQL, -10, 0)

        dgvStudentUserCodes.DataSource = dt

        For Each col As DataGridViewColumn In dgvStudentUserCodes.Columns

            ' IDs and the verification flag stay in the data but are hidden; only the verification
            ' code column is left editable, and every other column is read-only.
            Dim colNamesToHide = {"tblStudentUsers_UserMappingsID", "UserID", "StudentID", "EmailVerified"}
            Dim colNamesToSkip = {"Κωδικός Επαλήθευσης"}

            If colNamesToHide.Contains(col.Name) Then col.Visible = False
            If colNamesToSkip.Contains(col.Name) = False Then col.ReadOnly = True

        Next

        ' Colors are applied after binding because they are set on each cell.
        ColorDatagridView()

        RestorePreviouslySelectedStudent()

    End Sub

    ''' <summary>
    ''' Colors every cell of a row by EmailVerified: 1 gives green, 0 red and DBNull orange; any
    ''' other value keeps the green default.
    ''' </summary>
    Private Sub ColorDatagridView()

        For Each dgr As DataGridViewRow In dgvStudentUserCodes.Rows
            Dim RowColor As Drawing.Color = Drawing.Color.Green
            If Not IsDBNull(dgr.Cells("EmailVerified").Value) Then
                If dgr.Cells("EmailVerified").Value = 1 Then
                    RowColor = Drawing.Color.Green
                End If
                If dgr.Cells("EmailVerified").Value = 0 Then
                    RowColor = Drawing.Color.Red
                End If
            Else
                RowColor = Drawing.Color.Orange
            End If

            For Each dgc As DataGridViewCell In dgr.Cells
                dgc.Style.BackColor = RowColor
            Next
        Next

    End Sub

    ''' <summary>
    ''' Deletes each selected mapping and, for student mappings, the student user if no student
    ''' mapping still refers to it. Identity counters are reseeded to 0 when a table becomes empty,
    ''' so the next row starts again from 1.
    ''' </summary>
    Private Sub BtnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click

        Cursor = Cursors.WaitCursor

        Dim SQL As String

        ' The selection is captured before any delete; the grid is reloaded only after the loop.
        Dim SelectedUserCodes As DataGridViewSelectedRowCollection = dgvStudentUserCodes.SelectedRows

        Dim iAsk As MsgBoxResult = MsgBoxResult.Ignore

        iAsk = MsgBox("Σίγουρα θέλετε να διαγράψετε τους επιλεγμένους κωδικούς;", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Διαγραφή")

        Dim UserID As Integer

        Dim dt As DataTable

        If iAsk = MsgBoxResult.Yes Then

            For Each dgr As DataGridViewRow In SelectedUserCodes

                Dim UserMappingsID As Integer = dgr.Cells("tblStudentUsers_UserMappingsID").Value

                ' Teacher mappings return no row here, so UserID stays -1 and only the mapping is
                ' removed, leaving tblUsers untouched.
                SQL = "SELECT UserID FROM tblStudentUsers_UserMappings WHERE tblStudentUsers_UserMappingsID=" & UserMappingsID & " AND isTeacher=0"

                dt = RunSqlAccessR(SQL, -10, 0)

                UserID = -1

                If dt.Rows.Count > 0 Then

                    If Not IsDBNull(dt.Rows(0)("UserID")) Then UserID = dt.Rows(0)("UserID")

                End If

                SQL = "DELETE FROM tblStudentUsers_UserMappings WHERE tblStudentUsers_UserMappingsID =" & UserMappingsID

                RunSqlAccessR(SQL, -10, 0)

                SQL = "SELECT COUNT(*) AS cnt FROM tblStudentUsers_UserMappings"

                dt = RunSqlAccessR(SQL, -10, 0)

                If dt.Rows(0)("cnt") = 0 Then

                    ' DBCC CHECKIDENT with RESEED 0 on a table that has held rows makes the next
                    ' identity value 1.
                    SQL = "DBCC CHECKIDENT(tblStudentUsers_UserMappings, RESEED, 0);"

                    RunSqlAccessR(SQL, -10, 0)

                End If

                ' A user still referenced by another student mapping, e.g. one account linked to
                ' two students, is kept.
                If UserID <> -1 Then

                    SQL = "SELECT UserID FROM tblStudentUsers_UserMappings WHERE UserID=" & UserID & " AND isTeacher=0"

                    dt = RunSqlAccessR(SQL, -10, 0)

                    If dt.Rows.Count = 0 Then

                        SQL = "DELETE FROM tblStudentUsers WHERE tblStudentUsersID =" & UserID

                        RunSqlAccessR(SQL, -10, 0)

                        SQL = "SELECT COUNT(*) AS cnt FROM tblStudentUsers"

                        dt = RunSqlAccessR(SQL, -10, 0)

                        If dt.Rows(0)("cnt") = 0 Then

                            SQL = "DBCC CHECKIDENT(tblStudentUsers, RESEED, 0);"

                            RunSqlAccessR(SQL, -10, 0)

                        End If

                    End If

                End If

            Next

            MsgBox("Η διαγραφή ολοκληρώθηκε με επιτυχία.", MsgBoxStyle.Information, "Διαγραφή")

            DgvStudentUserCodesFill()

        Else

        End If

        Cursor = Cursors.[Default]

    End Sub

    Private Sub BtnCreateSingle_Click(sender As Object, e As EventArgs) Handles btnCreateSingle.Click

        Cursor = Cursors.WaitCursor

        ' True makes CreateStudentUserCode generate a separate code for every entry; the
        ' multiple-code button passes False to share one code.
        CreateStudentUserCode(True)

        ' Unticking all nodes also refreshes the selection count through AfterCheck.
        ClearAllSelectedNodes(tvStudents.Nodes(0))

        Cursor = Cursors.[Default]

    End Sub

    Private Sub BtnCreateMultiple_Click(sender As Object, e As EventArgs) Handles btnCreateMultiple.Click

        Cursor = Cursors.WaitCursor

        CreateStudentUserCode(False)

        ClearAllSelectedNodes(tvStudents.Nodes(0))

        Cursor = Cursors.[Default]

    End Sub

    ''' <summary>
    ''' Recursively unticks the node and all descendants; each change raises AfterCheck, which
    ''' cascades and updates the count label, so the tree ends fully unticked.
    ''' </summary>
    Private Sub ClearAllSelectedNodes(tn As TreeNode)

        If tn.Checked = True Then
            tn.Checked = False
        End If

        If tn.Nodes.Count > 0 Then

            For Each subtn As TreeNode In tn.Nodes
                If subtn.Checked = True Then
                    subtn.Checked = False
                End If
                ClearAllSelectedNodes(subtn)
            Next

        End If

    End Sub

    ''' <summary>
    ''' Creates unredeemed code mappings (isTeacher=0, UserID left null) for the ticked students in
    ''' one multi-row INSERT. With IndividualCode True each entry gets its own code; with False the
    ''' first code generated is reused for all. When siblings are grouped an entry holds several AMs
    ''' separated by ';', and all of them share that entry's code. Example: three ticked students
    ''' with False give one code and three value tuples.
    ''' </summary>
    Private Sub CreateStudentUserCode(IndividualCode As Boolean)

        Dim AMs As String() = Nothing

        If tvStudents.Nodes.Count > 0 Then

            AMs = GetSelectedStudents(AMs, tvStudents.Nodes(0))

            ' Grouping runs only on a non-empty selection; a Nothing result afterwards means there
            ' is nothing to insert.
            If chkSameForSiblings.Checked = True AndAlso Not IsNothing(AMs) Then AMs = GroupBrothers(AMs)

            If IsNothing(AMs) Then Exit Sub

            Dim SQL As String = "INSERT INTO tblStudentUsers_UserMappings (isTeacher, StudentVerificationPassPhrase, StudentID, StudentAM) VALUES "

            Dim newguid As String = ""

            For Each AM As String In AMs

                ' In shared mode newguid is empty only before the first entry, so exactly one code
                ' is generated.
                If IndividualCode Or (IndividualCode = False And newguid = "") Then
                    Dim dt As DataTable
                    Do
                        ' A code is the first 13 characters of an upper-cased GUID (eight hex
                        ' digits, a hyphen, four hex digits) and is regenerated until no existing
                        ' mapping uses it.
                        newguid = Strings.Left(UCase(Guid.NewGuid.ToString), 13)
                        Dim SQLCheck As String = "SELECT * FROM tblStudentUsers_UserMappings WHERE StudentVerificationPassPhrase='" & newguid & "'"
                        dt = RunSqlAccessR(SQLCheck, -10, 0)
                    Loop Until dt.Rows.Count = 0
                End If

                Dim AMList As String() = AM.Split(";")

                For Each singleAM As String In AMList

                    ' StudentID is looked up by AM in the in-memory Students_ table.
                    Dim q = From Student In Students_
                            Where Student("AM") = singleAM
                            Select Student("StudentID")

                    SQL += "(0, '" & newguid & "', " & q.FirstOrDefault & ", '" & SqlEscape(singleAM) & "'" & "), "

                Next

            Next

            ' Drops the trailing ", " left by the last value tuple.
            SQL = Strings.Left(SQL, SQL.Length - 2)

            RunSqlAccessR(SQL, -10, 0)

            DgvStudentUserCodesFill()

            ' Makes the row holding the last generated code current and calls the selection
            ' handler directly so the details box shows that code's student.
            For Each dgr As DataGridViewRow In dgvStudentUserCodes.Rows

                If Not IsDBNull(dgr.Cells("Κωδικός Επαλήθευσης").Value) Then

                    If dgr.Cells("Κωδικός Επαλήθευσης").Value = newguid Then

                        dgvStudentUserCodes.CurrentCell = dgr.Cells("Κωδικός Επαλήθευσης")

                        DgvStudentUserCodes_SelectionChanged(Nothing, Nothing)

                        Exit For

                    End If

                End If

            Next

            MsgBox("Η δημιουργία κωδικών ολοκληρώθηκε με επιτυχία.", MsgBoxStyle.Information, "Δημιουργία")

        End If

    End Sub

    ''' <summary>
    ''' Turns the selected AMs into sibling entries, each a ';'-joined list of AMs whose students
    ''' share a non-empty father or mother mobile with the entry's student. Siblings are searched
    ''' among all students, not only the selected ones, and each AM appears in at most one entry.
    ''' Example: selecting A and B, where B has A's father's mobile, gives {"A;B"}, and B starts no
    ''' entry of its own.
    ''' </summary>
    Private Function GroupBrothers(ByRef AMs As String())


        Dim SQL As String

        ' Quoted, escaped list of the selected AMs for the IN clause below.
        Dim CommaSeparatedStudents As String = Join(AMs.Select(Function(sAM) SqlEscape(sAM)).ToArray(), "','")

        CommaSeparatedStudents = "'" & CommaSeparatedStudents & "'"
        Dim ListOfAMs As String() = Nothing
        Dim ListOfSubAMs As String() = Nothing

        For Each AM As String In AMs

            ' An AM already absorbed as a sibling starts no new entry.
            If Not IsNothing(ListOfAMs) Then

                If ListOfAMs.Contains(AM) = False Then

                    ReDim Preserve ListOfAMs(ListOfAMs.Count)
                    ListOfAMs(ListOfAMs.Count - 1) = AM
                    ReDim Preserve ListOfSubAMs(ListOfSubAMs.Count)
                    ListOfSubAMs(ListOfSubAMs.Count - 1) = AM
                End If

            Else
                ReDim ListOfAMs(0)
                ListOfAMs(ListOfAMs.Count - 1) = AM
                ReDim ListOfSubAMs(0)
                ListOfSubAMs(ListOfSubAMs.Count - 1) = AM

            End If

            SQL = "SELECT tblRegistration_Students.F_MobPhone, tblRegistration_Students.M_MobPhone " &
                             "FROM Students LEFT JOIN tblRegistration_Students ON Students.AM=tblRegistration_Students.AM WHERE Students.AM='" & SqlEscape(AM) & "' AND Students.AM IN (" & CommaSeparatedStudents & ")"

            Dim dt As DataTable = RunSqlAccessR(SQL, -10, 0)

            If dt.Rows.Count > 0 Then

                Dim FatherMobilePhone As String = ""
                Dim MotherMobilePhone As String = ""
                If Not IsDBNull(dt.Rows(0)("F_MobPhone")) Then FatherMobilePhone = dt.Rows(0)("F_MobPhone")
                If Not IsDBNull(dt.Rows(0)("M_MobPhone")) Then MotherMobilePhone = dt.Rows(0)("M_MobPhone")

                ' The <>'' tests stop an empty number from matching every student without one: a
                ' missing phone becomes "" above and then matches nothing.
                SQL = "SELECT Students.AM FROM Students LEFT JOIN tblRegistration_Students ON Students.AM=tblRegistration_Students.AM WHERE ((tblRegistration_Students.F_MobPhone='" & SqlEscape(FatherMobilePhone) & "' AND tblRegistration_Students.F_MobPhone<>'') OR (tblRegistration_Students.M_MobPhone='" & SqlEscape(MotherMobilePhone) & "' AND tblRegistration_Students.M_MobPhone<>'')) AND Students.AM<>'" & SqlEscape(AM) & "'"

                Dim dtx As DataTable = RunSqlAccessR(SQL, -10, 0)

                For Each aRow As DataRow In dtx.Rows

                    Dim otherAM As String = aRow("AM")

                    If ListOfAMs.Contains(otherAM) = False Then

                        ReDim Preserve ListOfAMs(ListOfAMs.Count)
                        ListOfAMs(ListOfAMs.Count - 1) = otherAM

                        ' The sibling is appended to the last entry of ListOfSubAMs and recorded
                        ' in ListOfAMs so it is not listed again.
                        ListOfSubAMs(ListOfSubAMs.Count - 1) += ";" & otherAM

                    End If

                Next

            End If

        Next

        Return ListOfSubAMs

    End Function

    ''' <summary>
    ''' Links the ticked students to the chosen teacher's user ID as teacher mappings (isTeacher=1)
    ''' without a verification code. The teacher check comes first, and ticks are cleared at the end
    ''' whether or not rows were inserted.
    ''' </summary>
    Private Sub BtnCreateForTeacher_Click(sender As Object, e As EventArgs) Handles btnCreateForTeacher.Click

        Cursor = Cursors.WaitCursor

        If IsNothing(cmbTeachers.SelectedValue) Then

            MsgBox("Δεν έχετε επιλέξει καθηγητή.", MsgBoxStyle.Information, "Επιλέξτε καθηγητή")

            ' The cursor is reset here because Exit Sub skips the reset at the end.
            Cursor = Cursors.Default

            Exit Sub

        End If

        Dim AMs As String() = Nothing

        If tvStudents.Nodes.Count > 0 Then

            AMs = GetSelectedStudents(AMs, tvStudents.Nodes(0))

            If Not IsNothing(AMs) Then

                Dim SQL As String = "INSERT INTO tblStudentUsers_UserMappings (isTeacher, UserID, StudentID, StudentAM) VALUES "

                For Each AM As String In AMs

                    Dim q = From Student In Students_
                            Where Student("AM") = AM
                            Select Student("StudentID")

                    ' SelectedValue is the teacher's UsersID bound in CbLoadTeachers.
                    SQL += "(1, " & cmbTeachers.SelectedValue & ", " & q.FirstOrDefault & ", '" & SqlEscape(AM) & "'" & "), "

                Next

                SQL = Strings.Left(SQL, SQL.Length - 2)

                RunSqlAccessR(SQL, -10, 0)

                DgvStudentUserCodesFill()

                MsgBox("Η δημιουργία κωδικών ολοκληρώθηκε με επιτυχία.", MsgBoxStyle.Information, "Δημιουργία")

            Else

                MsgBox("Δεν έχετε επιλέξει μαθητή.", MsgBoxStyle.Information, "Επιλέξτε μαθητή")

            End If

        End If

        ClearAllSelectedNodes(tvStudents.Nodes(0))

        Cursor = Cursors.[Default]

    End Sub

    ''' <summary>
    ''' Deletes every mapping in the grid that shares the current row's verification code, so a
    ''' sibling group's code is removed from all its students at once. It uses the same orphan-user
    ''' cleanup and reseeding as BtnDelete_Click, and rows with no code, such as teacher mappings,
    ''' do nothing.
    ''' </summary>
    Private Sub BtnDeleteAllPassPhrase_Click(sender As Object, e As EventArgs) Handles btnDeleteAllPassPhrase.Click

        Cursor = Cursors.WaitCursor

        If Not IsNothing(dgvStudentUserCodes.CurrentRow) Then
            If Not IsDBNull(dgvStudentUserCodes.CurrentRow.Cells("Κωδικός Επαλήθευσης").Value) Then

                If MsgBox("Σίγουρα θέλετε να διαγράψετε τον κωδικό;", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Διαγραφή") = MsgBoxResult.Yes Then

                    Dim PassPhase As String = dgvStudentUserCodes.CurrentRow.Cells("Κωδικός Επαλήθευσης").Value

                    ' Iterates the grid as loaded before the deletes; it is reloaded once after
                    ' the loop.
                    For Each dgr As DataGridViewRow In dgvStudentUserCodes.Rows

                        If Not IsDBNull(dgr.Cells("Κωδικός Επαλήθευσης").Value) Then

                            If dgr.Cells("Κωδικός Επαλήθευσης").Value = PassPhase Then

                                Dim UserMappingsID As Integer = dgr.Cells("tblStudentUsers_UserMappingsID").Value

                                Dim SQL As String = "SELECT UserID FROM tblStudentUsers_UserMappings WHERE tblStudentUsers_UserMappingsID=" & UserMappingsID & " AND isTeacher=0"

                                Dim dt As DataTable = RunSqlAccessR(SQL, -10, 0)

                                Dim UserID = -1

                                If dt.Rows.Count > 0 Then

                                    If Not IsDBNull(dt.Rows(0)("UserID")) Then UserID = dt.Rows(0)("UserID")

                                End If

                                SQL = "DELETE FROM tblStudentUsers_UserMappings WHERE tblStudentUsers_UserMappingsID =" & UserMappingsID

                                RunSqlAccessR(SQL, -10, 0)

                                SQL = "SELECT COUNT(*) AS cnt FROM tblStudentUsers_UserMappings"

                                dt = RunSqlAccessR(SQL, -10, 0)

                                If dt.Rows(0)("cnt") = 0 Then

                                    SQL = "DBCC CHECKIDENT(tblStudentUsers_UserMappings, RESEED, 0);"

                                    RunSqlAccessR(SQL, -10, 0)

                                End If

                                If UserID <> -1 Then

                                    SQL = "SELECT UserID FROM tblStudentUsers_UserMappings WHERE UserID=" & UserID & " AND isTeacher=0"

                                    dt = RunSqlAccessR(SQL, -10, 0)

                                    If dt.Rows.Count = 0 Then

                                        SQL = "DELETE FROM tblStudentUsers WHERE tblStudentUsersID =" & UserID

                                        RunSqlAccessR(SQL, -10, 0)

                                        SQL = "SELECT COUNT(*) AS cnt FROM tblStudentUsers"

                                        dt = RunSqlAccessR(SQL, -10, 0)

                                        If dt.Rows(0)("cnt") = 0 Then

                                            SQL = "DBCC CHECKIDENT(tblStudentUsers, RESEED, 0);"

                                            RunSqlAccessR(SQL, -10, 0)

                                        End If

                                    End If

                                End If

                            End If

                        End If

                    Next

                    DgvStudentUserCodesFill()

                    MsgBox("Η διαγραφή ολοκληρώθηκε με επιτυχία.", MsgBoxStyle.Information, "Διαγραφή")

                End If

            End If

        End If

        Cursor = Cursors.[Default]

    End Sub

    ''' <summary>
    ''' Empties both tables and reseeds both identities to 0 after one confirmation, removing the
    ''' mappings before the users.
    ''' </summary>
    Private Sub BtnDeleteAll_Click(sender As Object, e As EventArgs) Handles btnDeleteAll.Click

        Cursor = Cursors.WaitCursor

        If MsgBox("Σίγουρα θέλετε να διαγράψετε όλους τους κωδικούς;", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Διαγραφή όλων") = MsgBoxResult.Yes Then

            Dim SQL As String = "DELETE FROM tblStudentUsers_UserMappings"

            RunSqlAccessR(SQL, -10, 0)

            SQL = "DBCC CHECKIDENT(tblStudentUsers_UserMappings, RESEED, 0);"

            RunSqlAccessR(SQL, -10, 0)

            SQL = "DELETE FROM tblStudentUsers"

            RunSqlAccessR(SQL, -10, 0)

            SQL = "DBCC CHECKIDENT(tblStudentUsers, RESEED, 0);"

            RunSqlAccessR(SQL, -10, 0)

            DgvStudentUserCodesFill()

            MsgBox("Η διαγραφή ολοκληρώθηκε με επιτυχία.", MsgBoxStyle.Information, "Διαγραφή όλων")

        End If

        Cursor = Cursors.[Default]

    End Sub

    ''' <summary>
    ''' Printing needs a current row, but the sheets come from all selected rows.
    ''' </summary>
    Private Sub BtnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click

        If Not IsNothing(dgvStudentUserCodes.CurrentRow) Then

            PrintInstructions()

        Else
            MessageBox.Show("Δεν έχετε επιλέξει μαθητή για εκτύπωση.", "Εκτύπωση", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End If

    End Sub


    ''' <summary>
    ''' Sets up a portrait document with 50-unit margins (hundredths of an inch) and prints it when
    ''' the print dialog returns OK, otherwise shows a preview. LastRec is reset both here and on
    ''' BeginPrint, so a preview and a later print both start from the first selected row.
    ''' </summary>
    Private Sub PrintInstructions()

        LastRec = 0

        Dim pd As New Drawing.Printing.PrintDocument

        AddHandler pd.PrintPage, AddressOf PrintDocument2_PrintPage

        AddHandler pd.BeginPrint, Sub(s, ev) LastRec = 0

        Dim ppd As New PrintDialog

        pd.DefaultPageSettings.Landscape = False

        ' A4 is chosen only if the default printer lists it; otherwise the printer's default paper
        ' remains.
        For i As Integer = 0 To pd.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If pd.DefaultPageSettings.PrinterSettings.PaperSizes.Item(i).Kind = Drawing.Printing.PaperKind.A4 Then
                pd.DefaultPageSettings.PaperSize = pd.DefaultPageSettings.PrinterSettings.PaperSizes.Item(i)
                Exit For
            End If
        Next

        pd.DefaultPageSettings.Margins.Left = 50
        pd.DefaultPageSettings.Margins.Right = 50
        pd.DefaultPageSettings.Margins.Top = 50
        pd.DefaultPageSettings.Margins.Bottom = 50


        ppd.Document = pd

        Dim result As DialogResult = ppd.ShowDialog()

        If result = DialogResult.OK Then

            ' A4 is looked up again because the dialog may have switched to a printer with a
            ' different paper list.
            For i As Integer = 0 To pd.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
                If pd.DefaultPageSettings.PrinterSettings.PaperSizes.Item(i).Kind = Drawing.Printing.PaperKind.A4 Then
                    pd.DefaultPageSettings.PaperSize = pd.DefaultPageSettings.PrinterSettings.PaperSizes.Item(i)
                    Exit For
                End If
            Next

            pd.Print()

        Else

            Dim pv As New PrintPreviewDialog

            pv.Document = pd

            pv.ShowDialog()

        End If

    End Sub

    ''' <summary>
    ''' Draws one instruction sheet per call for the next selected student row: school header, a
    ''' framed block with AM, name and class, a framed block with the website, the register button
    ''' and the code, and a warning. It skips rows already printed and teacher rows, and requests
    ''' another page while selected rows remain.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(ByVal sender As Object, e As Drawing.Printing.PrintPageEventArgs)

        Dim x As Single = e.MarginBounds.Left
        Dim fontsize As Integer = 12
        Dim fontname As String = "Arial"
        Dim FontStyleRegular As FontStyle = FontStyle.Regular
        Dim FontStyleBold As FontStyle = FontStyle.Bold
        Dim FontStyleBoldUnderline As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim y As Single = e.MarginBounds.Top
        Dim textHeight As Single = 0.0F

        Dim NormalFont As Font = New Font(fontname, fontsize, FontStyleBold)

        Dim Arial18Regular As Font = New Font("Arial", 18, FontStyle.Regular)
        Dim Arial18Bold As Font = New Font("Arial", 18, FontStyle.Bold)
        Dim Arial18BoldUnderline As Font = New Font("Arial", 18, FontStyle.Bold Or FontStyle.Underline)

        Dim Arial12Bold As Font = New Font("Arial", 12, FontStyle.Bold)
        Dim Arial12BoldUnderline As Font = New Font("Arial", 12, FontStyle.Bold Or FontStyle.Underline)
        Dim Arial12Regular As Font = New Font("Arial", 12, FontStyle.Regular)

        Dim Arial14Regular As Font = New Font("Arial", 14, FontStyle.Regular)
        Dim Arial14Bold As Font = New Font("Arial", 14, FontStyle.Bold)
        Dim Arial14BoldUnderline As Font = New Font("Arial", 14, FontStyle.Bold Or FontStyle.Underline)

        Dim Arial10Regular As Font = New Font("Arial", 10, FontStyle.Regular)
        Dim Arial10Bold As Font = New Font("Arial", 10, FontStyle.Bold)
        Dim Arial10BoldItalic As Font = New Font("Arial", 10, FontStyle.Bold Or FontStyle.Italic)

        Dim TitleFont As Font = New Font(fontname, fontsize + 10, FontStyleBoldUnderline)
        Dim HeadingFont As Font = New Font(fontname, fontsize, FontStyleBoldUnderline)
        Dim NormalFontRegular As Font = New Font(fontname, fontsize, FontStyleRegular)
        Dim NormalFontRegularSmaller As Font = New Font(fontname, fontsize - 3, FontStyleRegular)

        ' Finally disposes the fonts on every exit, including the early Exit Sub paths.
        Try

        Dim brush = Brushes.Black
        Dim pen As Pen = Pens.Black

        Dim s As Integer = 1
        Dim sfmt2 As New StringFormat(StringFormatFlags.LineLimit)
        Dim VLimit As Integer = 22
        sfmt2.Trimming = StringTrimming.EllipsisCharacter
        sfmt2.LineAlignment = StringAlignment.Center
        Dim StScRect As SizeF
        Dim r As RectangleF
        ' The printable width is split into 48 columns and every width below is a multiple of one
        ' column. Example: A4 is 827 hundredths wide, minus two 50 margins gives 727, and 727 / 48
        ' = 15.15 is stored as 15, so a full row is 720.
        Dim PageWidth As Integer = e.MarginBounds.Width / 48
        Dim SQL As String
        SQL = "SELECT SchoolName, SchoolYear FROM Settings"
        Dim dt As DataTable = RunSqlAccessR(SQL, -10, 0)
        ' Without a Settings row the header cannot be drawn, so nothing is printed and no further
        ' page is requested.
        If dt.Rows.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbNewLine & "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            Exit Sub
        End If

        Dim SelectedUserCodes As DataGridViewSelectedRowCollection = dgvStudentUserCodes.SelectedRows

        Dim LoopCounter As Integer = 0

        For Each dgr As DataGridViewRow In SelectedUserCodes

            LoopCounter += 1

            ' LoopCounter counts every selected row, so rows printed on earlier pages are passed
            ' over; teacher rows never get a sheet.
            If (LoopCounter > LastRec) And Not dgr.Cells("Καθηγητής").Value Then

                With dgr

                    sfmt2.Alignment = StringAlignment.Near
                    StScRect.Width = 32 * PageWidth
                    StScRect.Height = 22
                    r = New RectangleF(x, y, StScRect.Width, StScRect.Height)
                    e.Graphics.DrawString("ΣΧΟΛΕΙΟ: " & dt.Rows(0)("SchoolName"), Arial10Regular, Brushes.Black, r, sfmt2)
                    x += r.Width
                    sfmt2.Alignment = StringAlignment.Far
                    StScRect.Width = 16 * PageWidth
                    StScRect.Height = 22
                    r = New RectangleF(x, y, StScRect.Width, StScRect.Height)
                    e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & dt.Rows(0)("SchoolYear"), Arial10Regular, Brushes.Black, r, sfmt2)
                    y += r.Height

                    y += r.Height

                    x = e.MarginBounds.Left
                    sfmt2.Alignment = StringAlignment.Center
                    StScRect.Width = 48 * PageWidth
                    StScRect.Height = 22
                    r = New RectangleF(x, y, StScRect.Width, StScRect.Height)
                    e.Graphics.DrawString("ΗΛΕΚΤΡΟΝΙΚΟ ΣΥΣΤΗΜΑ ΔΙΟΙΚΗΣΗΣ", Arial12BoldUnderline, Brushes.Black, r, sfmt2)
                    y += r.Height

                    y += r.Height

                    sfmt2.Alignment = StringAlignment.Near
                    StScRect.Width = 48 * PageWidth
                    ' A frame height of 110 holds the 22-unit gap plus the three 22-unit lines
                    ' drawn inside it.
                    StScRect.Height = 110
                    r = New RectangleF(x, y, StScRect.Width, StScRect.Height)
                    e.Graphics.DrawRectangle(pen, r.X, r.Y, r.Width, r.Height)

                    y += 22
                    x = e.MarginBounds.Left
                    sfmt2.Alignment = StringAlignment.Far
                    StScRect.Width = 16 * PageWidth
                    StScRect.Height = 22
                    r = New RectangleF(x, y, StScRect.Width, StScRect.Height)
                    e.Graphics.DrawString("Αρ. Μητρώου: ", Arial12Regular, Brushes.Black, r, sfmt2)
                    x += r.Width
                    sfmt2.Alignment = StringAlignment.Near
                    StScRect.Width = 16 * PageWidth
                    StScRect.Height = 22
                    r = New RectangleF(x, y, StScRect.Width, StScRect.Height)
                    e.Graphics.DrawString(.Cells("ΑΜ").Value, Arial12Bold, Brushes.Black, r, sfmt2)
                    y += r.Height
                    x = e.MarginBounds.Left
                    sfmt2.Alignment = StringAlignment.Far
                    StScRect.Width = 16 * PageWidth
                    StScRect.Height = 22
                    r = New RectangleF(x, y, StScRect.Width, StScRect.Height)
                    e.Graphics.DrawString("Ονοματεπώνυμο Μαθητή: ", Arial12Regular, Brushes.Black, r, sfmt2)
                    x += r.Width
                    sfmt2.Alignment = StringAlignment.Near
                    StScRect.Width = 38 * PageWidth
                    StScRect.Height = 22
                    r = New RectangleF(x, y, StScRect.Width, StScRect.Height)
                    e.Graphics.DrawString(.Cells("Επίθετο Μαθητή").Value & " " & .Cells("Όνομα Μαθητή").Value, Arial12Bold, Brushes.Black, r, sfmt2)
                    y += r.Height
                    x = e.MarginBounds.Left
                    sfmt2.Alignment = StringAlignment.Far
                    StScRect.Width = 16 * PageWidth
                    StScRect.Height = 22
                    r = New RectangleF(x, y, StScRect.Width, StScRect.Height)
                    e.Graphics.DrawString("Τμήμα: ", Arial12Regular, Brushes.Black, r, sfmt2)
                    x += r.Width
                    sfmt2.Alignment = StringAlignment.Near
                    StScRect.Width = 16 * PageWidth
                    StScRect.Height = 22
                    r = New RectangleF(x, y, StScRect.Width, StScRect.Height)
                    e.Graphics.DrawString(.Cells("Τμήμα").Value, Arial12Bold, Brushes.Black, r, sfmt2)
                    y += r.Height

                    y += 44

                    x = e.MarginBounds.Left
                    sfmt2.Alignment = StringAlignment.Near
                    StScRect.Width = 48 * PageWidth
                    ' A frame height of 176 is eight 22-unit lines: a leading gap plus the six
                    ' instruction lines drawn inside it.
                    StScRect.Height = 176
                    r = New RectangleF(x, y, StScRect.Width, StScRect.Height)
                    e.Graphics.DrawRectangle(pen, r.X, r.Y, r.Width, r.Height)

                    y += 22
                    x = e.MarginBounds.Left
                    sfmt2.Alignment = StringAlignment.Near
                    StScRect.Width = 48 * PageWidth
                    StScRect.Height = 22
                    r = New RectangleF(x, y, StScRect.Width, StScRect.Height)
                    e.Graphics.DrawString("Για την πρόσβαση σας στο σύστημα θα πρέπει να επισκεφτείτε τη σελίδα: ", Arial12Regular, Brushes.Black, r, sfmt2)
                    y += r.Height
                    sfmt2.Alignment = StringAlignment.Center
                    r = New RectangleF(x, y, StScRect.Width, StScRect.Height)
                    ' The address comes from GetWebSiteURL, which queries the remote server each
                    ' time a sheet is drawn.
                    e.Graphics.DrawString(GetWebSiteURL, Arial12Bold, Brushes.Black, r, sfmt2)
                    y += r.Height
                    x = e.MarginBounds.Left
                    sfmt2.Alignment = StringAlignment.Near
                    StScRect.Width = 48 * PageWidth
                    StScRect.Height = 22
                    r = New RectangleF(x, y, StScRect.Width, StScRect.Height)
                    e.Graphics.DrawString("Στη συνέχεια πατήστε στο κουμπί:", Arial12Regular, Brushes.Black, r, sfmt2)
                    y += r.Height
                    sfmt2.Alignment = StringAlignment.Center
                    r = New RectangleF(x, y, StScRect.Width, StScRect.Height)
                    e.Graphics.DrawString("Εγγραφή", Arial12Bold, Brushes.Black, r, sfmt2)
                    y += r.Height
                    x = e.MarginBounds.Left
                    sfmt2.Alignment = StringAlignment.Near
                    StScRect.Width = 48 * PageWidth
                    StScRect.Height = 22
                    r = New RectangleF(x, y, StScRect.Width, StScRect.Height)
                    e.Graphics.DrawString("Τέλος συμπληρώστε τα στοιχεία σας χρησιμοποιώντας ως κωδικό επαλήθευσης τον κωδικό: ", Arial12Regular, Brushes.Black, r, sfmt2)
                    y += r.Height
                    sfmt2.Alignment = StringAlignment.Center
                    r = New RectangleF(x, y, StScRect.Width, StScRect.Height)
                    e.Graphics.DrawString(.Cells("Κωδικός Επαλήθευσης").Value, Arial12Bold, Brushes.Black, r, sfmt2)

                    y += r.Height

                    y += 44

                    x = e.MarginBounds.Left
                    sfmt2.Alignment = StringAlignment.Center
                    StScRect.Width = 48 * PageWidth
                    StScRect.Height = 66
                    r = New RectangleF(x, y, StScRect.Width, StScRect.Height)
                    e.Graphics.DrawString("Μην αποκαλύπτετε ή δημοσιεύετε τον κωδικό επαλήθευσης σε άλλα άτομα", Arial14BoldUnderline, Brushes.Black, r, sfmt2)

                End With


                ' Stops after one sheet per page; LastRec records how many selected rows have been
                ' handled so the next call resumes after them. When the last row is reached
                ' HasMorePages stays False and the job ends.
                If LoopCounter < SelectedUserCodes.Count Then
                    e.HasMorePages = True
                    LastRec = LoopCounter
                    Exit Sub
                End If

            End If

        Next

        Finally
            DisposeAll(NormalFont, Arial18Regular, Arial18Bold, Arial18BoldUnderline, Arial12Bold, Arial12BoldUnderline, Arial12Regular, Arial14Regular, Arial14Bold, Arial14BoldUnderline, Arial10Regular, Arial10Bold, Arial10BoldItalic, TitleFont, HeadingFont, NormalFontRegular, NormalFontRegularSmaller)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the SMS text from the site address and the current row's code, then opens frmSMS only
    ''' when the current student can be ticked in its contacts tree; otherwise it reports that no
    ''' phone is registered. The form is disposed on both paths.
    ''' </summary>
    Private Sub BtnSMS_Click(sender As Object, e As EventArgs) Handles btnSMS.Click

        If Not IsNothing(dgvStudentUserCodes.CurrentRow) Then

            Dim WebURL As String = GetWebSiteURL()

            Dim dgr As DataGridViewRow = dgvStudentUserCodes.CurrentRow

            Dim SMS_Text As String = ""

            SMS_Text += "Επισκεφτείτε τη σελίδα:" & vbNewLine &
                                WebURL & vbNewLine &
                                "Πατήστε Εγγραφή" & vbNewLine &
                                "Χρησιμοποιήστε ως κωδικό επαλήθευσης τον κωδικό:" & vbNewLine

            SMS_Text += dgr.Cells("Κωδικός Επαλήθευσης").Value

            Dim vForm As frmSMS = New frmSMS

            vForm.txtSMS.Text = SMS_Text

            vForm.TreeViewFill()

            ' Contact node text is matched exactly as AM, surname and first name separated by
            ' single spaces.
            Dim sTemp As String = dgr.Cells("ΑΜ").Value & " " & dgr.Cells("Επίθετο Μαθητή").Value & " " & dgr.Cells("Όνομα Μαθητή").Value
            If CheckNode(vForm.tvContacts.Nodes, sTemp) Then
                vForm.ShowDialog()
                vForm.Dispose()
            Else
                MsgBox("Δεν υπάρχει καταχωρημένο τηλέφωνο για το μαθητή/τρια." & vbNewLine & "Η αποστολή του μηνύματος δεν μπορεί να πραγματοποιηθεί.", MsgBoxStyle.Information, "Δεν υπάρχει τηλέφωνο.")
                vForm.Dispose()
                Exit Sub
            End If

        Else
            MessageBox.Show("Δεν έχετε επιλέξει μαθητή.", "SMS", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End If

    End Sub

    ''' <summary>
    ''' Ticks and reveals every leaf below the top level whose text equals NodeToCheckText, and
    ''' returns True if any match was found in these nodes or their descendants. FoundNode is passed
    ''' down the recursion so an earlier match is not lost.
    ''' </summary>
    Private Function CheckNode(ByVal nodes As TreeNodeCollection, ByVal NodeToCheckText As String, Optional ByVal FoundNode As Boolean = False) As Boolean
        For Each tn As TreeNode In nodes
            If tn.Text = NodeToCheckText AndAlso tn.Level > 0 AndAlso tn.Nodes.Count = 0 Then
                tn.Checked = True
                tn.EnsureVisible()
                FoundNode = True
            End If
            If CheckNode(tn.Nodes, NodeToCheckText, FoundNode) Then
                FoundNode = True
            End If
        Next
        Return FoundNode
    End Function

    ''' <summary>
    ''' Row colors are set on each cell, so they are applied again after each sort.
    ''' </summary>
    Private Sub DgvStudentUserCodes_Sorted(sender As Object, e As EventArgs) Handles dgvStudentUserCodes.Sorted

        ColorDatagridView()

    End Sub


    ''' <summary>
    ''' Fills the details box for the current row: the student's, father's and mother's mobiles from
    ''' registration, then, if the row has a code, every message whose text contains that code,
    ''' ordered by delivery time. Each recipient number is labelled as student, father, mother or
    ''' teacher. Also called directly with Nothing arguments after codes are created.
    ''' </summary>
    Private Sub DgvStudentUserCodes_SelectionChanged(sender As Object, e As EventArgs) Handles dgvStudentUserCodes.SelectionChanged

        Dim sb As New StringBuilder
        sb.Clear()

        If Not IsNothing(dgvStudentUserCodes.CurrentRow) Then

            Dim SQL As String
            Dim dt As DataTable

            Dim AM As String = dgvStudentUserCodes.CurrentRow.Cells("ΑΜ").Value

            Dim PassPhase As String = Nothing

            If Not IsDBNull(dgvStudentUserCodes.CurrentRow.Cells("Κωδικός Επαλήθευσης").Value) Then PassPhase = dgvStudentUserCodes.CurrentRow.Cells("Κωδικός Επαλήθευσης").Value

            SQL = "SELECT StMobNo, F_MobPhone, M_MobPhone FROM tblRegistration_Students WHERE AM='" & SqlEscape(AM) & "'"

            dt = RunSqlAccessR(SQL, -10, 0)

            If dt.Rows.Count > 0 Then

                sb.Append("Τηλέφωνα Μαθητή: ").AppendLine()
                sb.Append("Κινητό Μαθητή: ")
                sb.Append(dt.Rows(0)("StMobNo"))
                sb.Append(" - ")
                sb.Append("Κινητό Πατέρα: ")
                sb.Append(dt.Rows(0)("F_MobPhone"))
                sb.Append(" - ")
                sb.Append("Κινητό Μητέρας: ")
                sb.Append(dt.Rows(0)("M_MobPhone")).AppendLine()

            End If

            ' Rows without a code, such as teacher mappings, show only the phones.
            If IsNothing(PassPhase) Then

                rtbStudentContactDetails.Text = sb.ToString()

                Exit Sub

            End If

            ' Messages are found by searching their text for the code, so any SMS that included
            ' the code is listed for this row.
            SQL = "SELECT MessageID, DateTimeToDeliver FROM tblMessage WHERE MessageText Like '%" & SqlEscape(PassPhase) & "%' Order By DateTimeToDeliver"

            Dim dt_SMS_Registration As DataTable = RunSqlAccessR(SQL, -10, 0)

            If dt_SMS_Registration.Rows.Count = 0 Then
                sb.Append("Δεν στάληκε SMS.")
            End If

            For Each dr As DataRow In dt_SMS_Registration.Rows

                SQL = "SELECT RecepientPhone FROM tblMessageRecepient Where MessageID ='" & SqlEscape(dr("MessageID")) & "'"

                dt = RunSqlAccessR(SQL, -10, 0)

                ' One recipient and several recipients get different wording (singular or plural
                ' phone); the labelling of each recipient is the same.
                If dt.Rows.Count = 1 Then

                    ' The date uses the current culture's day and month names.
                    sb.Append(CDate(dr("DateTimeToDeliver")).ToString("ddd dd MMM yyyy") & " - Στάληκε SMS στο τηλέφωνο: ").AppendLine()

                    For Each dr_SMS_Recepient_Registration As DataRow In dt.Rows

                        ' A recipient number is matched first against students' registration
                        ' phones; only when none match is it checked against teachers' mobiles,
                        ' and an unknown number is listed bare.
                        Dim SearchNumber As String = "SELECT LastName, FirstName, StMobNo, FatherName, F_MobPhone, MotherName, M_MobPhone FROM tblRegistration_Students Where (StMobNo = '" & SqlEscape(dr_SMS_Recepient_Registration("RecepientPhone")) & "' or F_MobPhone = '" & SqlEscape(dr_SMS_Recepient_Registration("RecepientPhone")) & "' or M_MobPhone = '" & SqlEscape(dr_SMS_Recepient_Registration("RecepientPhone")) & "') And AM<>0"

                        Dim dt_SearchNumber As DataTable = RunSqlAccessR(SearchNumber, -10, 0)

                        If dt_SearchNumber.Rows.Count = 0 Then

                            Dim SearchTeacherNumber As String = "SELECT FullName FROM teachers WHERE PMP IN (SELECT userPMP FROM tblUsers WHERE TeMobile='" & SqlEscape(dr_SMS_Recepient_Registration("RecepientPhone")) & "')"

                            Dim dt_SearchTeacherNumber As DataTable = RunSqlAccessR(SearchTeacherNumber, -10, 0)

                            If dt_SearchTeacherNumber.Rows.Count > 0 Then

                                sb.Append(dr_SMS_Recepient_Registration("RecepientPhone"))
                                sb.Append(" - " & "Καθηγητή" & " - " & dt_SearchTeacherNumber.Rows(0)("FullName")).AppendLine()

                            Else

                                sb.Append(dr_SMS_Recepient_Registration("RecepientPhone")).AppendLine()

                            End If

                        End If

                        If dt_SearchNumber.Rows.Count > 0 Then

                            ' The first matching registration row is used, and a number equal to
                            ' several of its phones is listed once for each matching role.
                            If dt_SearchNumber.Rows(0)("StMobNo") = dr_SMS_Recepient_Registration("RecepientPhone") Then
                                sb.Append(dr_SMS_Recepient_Registration("RecepientPhone"))
                                sb.Append(" - " & "Μαθητή").AppendLine()
                            End If

                            If dt_SearchNumber.Rows(0)("F_MobPhone") = dr_SMS_Recepient_Registration("RecepientPhone") Then
                                sb.Append(dr_SMS_Recepient_Registration("RecepientPhone"))
                                sb.Append(" - " & "Πατέρα" & " - " & dt_SearchNumber.Rows(0)("FatherName")).AppendLine()
                            End If

                            If dt_SearchNumber.Rows(0)("M_MobPhone") = dr_SMS_Recepient_Registration("RecepientPhone") Then
                                sb.Append(dr_SMS_Recepient_Registration("RecepientPhone"))
                                sb.Append(" - " & "Μητέρας" & " - " & dt_SearchNumber.Rows(0)("MotherName")).AppendLine()
                            End If

                        End If

                    Next

                    sb.AppendLine()

                ElseIf dt.Rows.Count > 1 Then

                    sb.Append(CDate(dr("DateTimeToDeliver")).ToString("ddd dd MMM yyyy") & " - Στάληκε SMS στα τηλέφωνα: ").AppendLine()

                    For Each dr_SMS_Recepient_Registration As DataRow In dt.Rows

                        Dim SearchNumber As String = "SELECT LastName, FirstName, StMobNo, FatherName, F_MobPhone, MotherName, M_MobPhone FROM tblRegistration_Students Where (StMobNo = '" & SqlEscape(dr_SMS_Recepient_Registration("RecepientPhone")) & "' or F_MobPhone = '" & SqlEscape(dr_SMS_Recepient_Registration("RecepientPhone")) & "' or M_MobPhone = '" & SqlEscape(dr_SMS_Recepient_Registration("RecepientPhone")) & "') And AM<>0"

                        Dim dt_SearchNumber As DataTable = RunSqlAccessR(SearchNumber, -10, 0)

                        If dt_SearchNumber.Rows.Count = 0 Then

                            Dim SearchTeacherNumber As String = "SELECT FullName FROM teachers WHERE PMP IN (SELECT userPMP FROM tblUsers WHERE TeMobile='" & SqlEscape(dr_SMS_Recepient_Registration("RecepientPhone")) & "')"

                            Dim dt_SearchTeacherNumber As DataTable = RunSqlAccessR(SearchTeacherNumber, -10, 0)

                            If dt_SearchTeacherNumber.Rows.Count > 0 Then

                                sb.Append(dr_SMS_Recepient_Registration("RecepientPhone"))
                                sb.Append(" - " & "Καθηγητή" & " - " & dt_SearchTeacherNumber.Rows(0)("FullName")).AppendLine()

                            Else

                                sb.Append(dr_SMS_Recepient_Registration("RecepientPhone")).AppendLine()

                            End If

                        End If

                        If dt_SearchNumber.Rows.Count > 0 Then

                            If dt_SearchNumber.Rows(0)("StMobNo") = dr_SMS_Recepient_Registration("RecepientPhone") Then
                                sb.Append(dr_SMS_Recepient_Registration("RecepientPhone"))
                                sb.Append(" - " & "Μαθητή").AppendLine()
                            End If

                            If dt_SearchNumber.Rows(0)("F_MobPhone") = dr_SMS_Recepient_Registration("RecepientPhone") Then
                                sb.Append(dr_SMS_Recepient_Registration("RecepientPhone"))
                                sb.Append(" - " & "Πατέρα" & " - " & dt_SearchNumber.Rows(0)("FatherName")).AppendLine()
                            End If

                            If dt_SearchNumber.Rows(0)("M_MobPhone") = dr_SMS_Recepient_Registration("RecepientPhone") Then
                                sb.Append(dr_SMS_Recepient_Registration("RecepientPhone"))
                                sb.Append(" - " & "Μητέρας" & " - " & dt_SearchNumber.Rows(0)("MotherName")).AppendLine()
                            End If

                        End If

                    Next

                    sb.AppendLine()

                End If

            Next

        End If

        rtbStudentContactDetails.Text = sb.ToString()

    End Sub

    ''' <summary>
    ''' Returns the school's website address from the remote tblSchoolSettings row that matches this
    ''' school's public IP and name with WebEnabled=1; the built-in address is kept when either
    ''' value is unknown or no row matches.
    ''' </summary>
    Private Function GetWebSiteURL()

        Dim WebURL As String = "http://www.schoolportal.example/"

        Dim IC_Public As String = IC_Public_A
        Dim UID_Public As String = MyModule.UID_Public
        Dim PSW_Public As String = MyModule.PSW_Public

        Dim PublicIP As String = GetPublicIP()
        Dim DS_Public As String = MyModule.DS_Public

        ' When this machine's public IP equals IP_Public, the local data source is used for the
        ' remote query instead of the public one.
        If PublicIP = IP_Public Then
            DS_Public = DS_Local
        End If

        Dim SQL As String
        Dim dt As DataTable

        ' The decrypted setting holds the IP before the first comma; without a comma the detected
        ' public IP is used instead.
        Dim vDecryptedText As String = Decrypt(My.Settings.RemoteDataSource, "ENCRYPTION_KEY_PLACEHOLDER")
        Dim vIP As String = ""
        If InStr(vDecryptedText, ",") > 0 Then
            vIP = Strings.Left(vDecryptedText, InStr(vDecryptedText, ",") - 1)
        Else
            vIP = PublicIP
        End If

        Dim vSchoolName As String = ""

        ' The school name comes from the first row of the in-memory Settings_ table.
        Dim q = From Settings In Settings_
                Select Settings("SchoolName")

        Dim List = q.ToList()

        If List.Count > 0 Then
            vSchoolName = List(0)
        End If

        If vIP <> "" And vSchoolName <> "" Then

            SQL = "SELECT WebSiteURL FROM tblSchoolSettings Where SchoolPublicIP='" & SqlEscape(vIP) & "' AND SchoolName='" & SqlEscape(vSchoolName) & "' AND WebEnabled=1"

            dt = RunSqlOnRemoteServer(SQL, DS_Public, IC_Public, UID_Public, PSW_Public, 0)

            ' The first matching row wins.
            If dt.Rows.Count > 0 Then
                WebURL = dt.Rows(0)("WebSiteURL")
            End If

        End If

        Return WebURL

    End Function

    ''' <summary>
    ''' Reloading through DgvStudentUserCodesFill keeps the current student selected.
    ''' </summary>
    Private Sub cmdRefresh_Click(sender As Object, e As EventArgs) Handles cmdRefresh.Click
        Cursor = Cursors.WaitCursor
        DgvStudentUserCodesFill()
        Cursor = Cursors.[Default]
    End Sub

    ''' <summary>
    ''' Saves the AM of the current row, or an empty string when there is none.
    ''' </summary>
    Private Sub StorePreviouslySelectedStudent()
        If Not IsNothing(dgvStudentUserCodes.CurrentRow) Then
            PreviouslySelectedAM = dgvStudentUserCodes.CurrentRow.Cells("ΑΜ").Value
        Else
            PreviouslySelectedAM = ""
        End If
    End Sub

    ''' <summary>
    ''' Makes the first row whose AM matches the saved one current, so a student with several
    ''' mappings gets the first. The saved AM is cleared afterwards so a later reload does not reuse
    ''' it.
    ''' </summary>
    Private Sub RestorePreviouslySelectedStudent()

        If PreviouslySelectedAM <> "" Then

            For Each dgr As DataGridViewRow In dgvStudentUserCodes.Rows
                If dgr.Cells("ΑΜ").Value = PreviouslySelectedAM Then
                    dgvStudentUserCodes.ClearSelection()
                    dgr.Cells("ΑΜ").Selected = True
                    dgvStudentUserCodes.CurrentCell = dgr.Cells("ΑΜ")
                    Exit For
                End If
            Next

            PreviouslySelectedAM = ""
        End If
    End Sub
End Class
