''' <summary>
''' Lets the user build and edit a tree of recipient groups in tvContacts and store it, with phone
''' numbers, in tblSMSGroups. Loading rebuilds the saved tree from each row's dotted ItemNumber. The
''' auto-create button first has GetGroupsToRecreate copy every checked top-level group into
''' sqlResult_Recreate, then regenerates standard branches from teacher, extra-duty, student and
''' timetable data and appends those groups again. The user shapes the tree by adding, renaming,
''' deleting, dragging (Ctrl copies, otherwise moves) and copying checked leaves into the selected
''' node, and checking a node checks its whole subtree. Saving blanks NULL phone columns, empties
''' tblSMSGroups and writes every node depth-first through AddToDatabase.
''' </summary>
Public Class frmEditSMSGroups

    ''' <summary>
    ''' Holds (Node_Text, Child1..Child3) text paths taken from the checked top-level groups by
    ''' GetGroupsToRecreate; the auto-create handler reads it at its end to add those groups back
    ''' after clearing the tree. It stays Nothing until that button is first used.
    ''' </summary>
    Dim sqlResult_Recreate As DataTable = Nothing

    Private Sub FrmEditSMSGroups_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        ' Shows the tree as CreateDatabaseTable last wrote it to tblSMSGroups.
        TreeViewFill()
    End Sub

    ' Step 1: Fill the TreeView Control
    Private Sub TreeViewFill()
        Dim sql As String
        Dim sqlResult_SMSGroups As DataTable
        Dim sqlResult_Users As DataTable
        Dim sqlResult_StudentsRegs As DataTable
        Dim i As Integer
        Dim NewNode As TreeNode = Nothing

        tvContacts.BeginUpdate()

        tvContacts.Nodes.Clear()

        sql = "SELECT * FROM tblSMSGroups"
        sqlResult_SMSGroups = RunSqlAccessR(sql)

        sql = "SELECT userPMP, FullName, userSpecialty, userPrivilages, TeMobile FROM tblUsers JOIN Teachers on userPMP=PMP WHERE TeMobile<>'' ORDER BY FullName"
        sqlResult_Users = RunSqlAccessR(sql)

        sql = "SELECT AM, StMobNo, F_MobPhone, M_MobPhone, DefaultTel FROM tblRegistration_Students"
        sqlResult_StudentsRegs = RunSqlAccessR(sql)

        ' i tracks the depth of NewNode (1 = top level). Only the number of dots in ItemNumber is
        ' used, so the tree shape comes from row order: each row must follow its parent and
        ' earlier siblings, and the first row must be top-level because NewNode starts as Nothing.
        i = 1
        For Each row As DataRow In sqlResult_SMSGroups.Rows
            Dim s As String = row.Item("ItemNumber")
            Dim Indx As Integer = 0
            Dim fnd As Boolean = False
            ' Counts the dots by cutting the string after each one: "0.3.1." gives Indx 3, the
            ' depth AddToDatabase wrote it at.
            Do Until fnd = True
                Dim a As Integer = InStr(s, ".")
                If a <> 0 Then
                    s = Mid(s, a + 1, Len(s))
                    Indx = Indx + 1
                Else
                    fnd = True
                End If
            Loop

            ' Climb until NewNode is no deeper than the new row, then descend along last children
            ' until NewNode sits at depth Indx or Indx - 1.
            While i > Indx
                NewNode = NewNode.Parent
                i = i - 1
            End While
            While i < Indx - 1
                NewNode = NewNode.Nodes(NewNode.Nodes.Count - 1)
                i = i + 1
            End While
            ' At the same depth as NewNode the row is a sibling: it is added to the parent and
            ' NewNode steps up to that parent. Otherwise NewNode is the parent, so the row becomes
            ' its last child and NewNode moves onto it. Trace: rows "0.", "0.0.", "0.1.", "0.1.0."
            ' leave i at 1, 2, 1, 3; for the last row the second loop first steps down into "0.1."
            ' so the row lands under it.
            If Indx = 1 Then
                tvContacts.Nodes.Add(row.Item("ItemText"))
                NewNode = tvContacts.Nodes(tvContacts.Nodes.Count - 1)
                i = 1
            ElseIf i = Indx Then
                NewNode.Parent.Nodes.Add(row.Item("ItemText"))
                NewNode = NewNode.Parent
                i = i - 1
            Else
                NewNode.Nodes.Add(row.Item("ItemText"))
                NewNode = NewNode.Nodes(NewNode.Nodes.Count - 1)
                i = i + 1
            End If
        Next
        tvContacts.EndUpdate()
    End Sub

    ' Recursive sub that adds the stored children of a group to the tree.
    Private Sub AddNode(CurrNode As TreeNode, _aa As Integer)
        Dim sql As String
        Dim sqlResult As DataTable
        Dim aa As Integer

        ' Adds each row whose parent column equals _aa under CurrNode and recurses with that row's
        ' aa, so the whole subtree below _aa loads depth-first in the order the query returns
        ' rows. It uses the aa/parent columns that SaveNodeToDatabase writes, not ItemNumber.
        sql = "SELECT * FROM tblSMSGroups WHERE parent=" & _aa
        sqlResult = RunSqlAccessR(sql)

        For Each row As DataRow In sqlResult.Rows

            CurrNode.Nodes.Add(row.Item("ItemText"))
            ' aa is the row's own id, which its children carry in their parent column.
            aa = row.Item("aa")
            AddNode(CurrNode.Nodes(CurrNode.Nodes.Count - 1), aa)
        Next row
    End Sub

    ' 2α.   After Check option for propagation of check to the children-
    Private Sub TvContacts_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvContacts.AfterCheck
        Dim tn As TreeNode
        If e.Node.Nodes.Count > 0 Then
            For Each tn In e.Node.Nodes()
                ' Setting Checked on each child raises AfterCheck again for that child, so
                ' checking or unchecking a node spreads through its whole subtree, one level per
                ' event.
                tn.Checked = e.Node.Checked
            Next
        End If
    End Sub

    ''' <summary>
    ''' Replaces the tree with generated groups in this order: "Μόνιμοι Παραλήπτες" (left without
    ''' children), a teachers node at top index 1 with role, class-duty and teaching-staff headings,
    ''' a students node at index 2, then the groups saved in sqlResult_Recreate. i holds the current
    ''' top-level index and j the current heading under it.
    ''' </summary>
    Private Sub CmdAutoCreateGroups_Click(sender As System.Object, e As System.EventArgs) Handles cmdAutoCreateGroups.Click

        Me.Cursor = Cursors.WaitCursor

        ' Must run before the Clear below, since it reads the checked state of the very nodes the
        ' Clear removes.
        GetGroupsToRecreate()

        Dim i As Integer = 0


        tvContacts.BeginUpdate()

        tvContacts.Nodes.Clear()
        tvContacts.Nodes.Add("Μόνιμοι Παραλήπτες")
        Dim sql As String
        Dim sqlResult_1 As DataTable
        Dim sqlResult_2 As DataTable
        ' i becomes 1, the index of the teachers node added just below.
        i += 1
        sql = "SELECT userPMP, FullName, userSpecialty, userPrivilages, TeMobile FROM tblUsers JOIN Teachers on userPMP=PMP WHERE TeMobile<>'' ORDER BY FullName"
        sqlResult_1 = RunSqlAccessR(sql)
        Dim j As Integer = 0
        ' Θα δημιουργώ διαδικασία δημιουργίας κλαδιού για κάθε εγγραφή του sqlResult_1
        ' και μετά θα διαγράφω (ή όχι) εγγραφές από το sqlResult_1
        ' Διαγραφή εγγραφών
        If j = 0 Then
            tvContacts.Nodes.Add("Καθηγητές")
        End If
        ' Each pass removes every row whose UserPrivilages is 0 to 5, so when all users fall in
        ' that range the body runs once.
        While sqlResult_1.Rows.Count > 0
            ' Δημιουργία νέου κλαδιού για κάθε διαφορετική τιμή του UserPrivilages
            Dim privs As Integer
            ' Every value except 1 adds a heading under node i; 1 adds its own below, only when a
            ' user holds it. j must equal that heading's index for Nodes(j) below to reach it.
            For privs = 0 To 5
                Select Case privs
                    Case 0
                        tvContacts.Nodes(i).Nodes.Add("Διαχειριστές")
                    Case 2
                        tvContacts.Nodes(i).Nodes.Add("Διευθυντής/τρια")
                    Case 3
                        tvContacts.Nodes(i).Nodes.Add("ΒΔΑ")
                    Case 4
                        tvContacts.Nodes(i).Nodes.Add("ΒΔ")
                    Case 5
                        tvContacts.Nodes(i).Nodes.Add("Καθηγητές")
                End Select
                If privs <> 5 Then
                    Dim sqlResult_1v2 As DataTable
                    Dim sqlResult_1v2_FullNames As EnumerableRowCollection(Of Object)
                    ' The query runs over a copy so rows can be removed from sqlResult_1 while the
                    ' deferred query is still being enumerated.
                    sqlResult_1v2 = sqlResult_1.Copy()
                    sqlResult_1v2_FullNames = From FullNames In sqlResult_1v2 _
                                       Where FullNames("UserPrivilages") = privs _
                                       Select FullNames("FullName")
                    If sqlResult_1v2_FullNames.Count > 0 Then
                        If privs = 1 Then tvContacts.Nodes(i).Nodes.Add("Καθηγητής/τρια")
                        For Each Person As String In sqlResult_1v2_FullNames
                            ' People go under the heading at j, which the rule above keeps aligned
                            ' with the headings actually added.
                            tvContacts.Nodes(i).Nodes(j).Nodes.Add(Person)
                            ' Για κάθε Person βρίσκω την αντίστοιχη γραμμή στο sqlResult_1 και την διαγράφω
                            Dim rowsToDelete As DataRow() = sqlResult_1.Select("FullName = '" & Replace(Person, "'", "''") & "'")
                            For Each row As DataRow In rowsToDelete
                                sqlResult_1.Rows.Remove(row)
                            Next
                        Next Person
                        j += 1
                    Else
                        ' With no such users, privilege 1 added no heading, so j stays put; every
                        ' other value still moves past its empty heading.
                        If privs <> 1 Then
                            j += 1
                        End If
                    End If
                Else
                    Dim sqlResult_1v2 As DataTable

                    sqlResult_1v2 = sqlResult_1.Copy()

                    ' Specialties of privilege-5 users, sorted and without repeats; each gets a
                    ' node at index jj under the "Καθηγητές" heading, with those users' names
                    ' beneath it.
                    Dim colldistinctSpecialties_DP As IEnumerable(Of Object) = (From userSpecialties In sqlResult_1v2 _
                            Where userSpecialties("UserPrivilages") = privs _
                            Order By userSpecialties("userSpecialty") _
                            Select userSpecialties("userSpecialty")).Distinct
                    Dim jj As Integer = 0
                    If colldistinctSpecialties_DP.Count > 0 Then
                        For Each SpecialtyName As String In colldistinctSpecialties_DP
                            tvContacts.Nodes(i).Nodes(j).Nodes.Add(SpecialtyName)
                            'Πιάνω όλους του παραλήπτες που ανήκουν στην ειδικότητα
                            Dim FullName_DP As EnumerableRowCollection(Of Object)

                            FullName_DP = From FullNames In sqlResult_1v2 _
                      Where FullNames("UserPrivilages") = privs And FullNames("userSpecialty") = SpecialtyName _
                      Select FullNames("FullName")

                            ' The values iterated are FullName strings, not numbers; each becomes
                            ' a leaf under its specialty.
                            For Each PhoneNumber As String In FullName_DP
                                tvContacts.Nodes(i).Nodes(j).Nodes(jj).Nodes.Add(PhoneNumber)

                                'Διαγράφω τις αντίστοιχες εγγραφές από το sqlResult_1
                                Dim TeacherPhoneList As EnumerableRowCollection(Of Object)
                                TeacherPhoneList = From TeacherPhones In sqlResult_1v2 _
                                    Where TeacherPhones("FullName") = PhoneNumber _
                                    Select TeacherPhones("TeacherPhone")
                                ' Removal by name deletes every row with that FullName from the
                                ' original table, while the copy keeps feeding this loop.
                                Dim rowsToDelete As DataRow() = sqlResult_1.Select("FullName = '" & Replace(PhoneNumber, "'", "''") & "'")
                                For Each row As DataRow In rowsToDelete
                                    sqlResult_1.Rows.Remove(row)
                                Next
                            Next
                            jj = jj + 1
                        Next
                    End If
                    ' j advances even when no privilege-5 user exists, matching the heading
                    ' already added for privilege 5.
                    j += 1
                End If
            Next
        End While

        ' MK indexes the grade nodes under the class-teacher heading, which sits at index j just
        ' after the role headings.
        Dim MK As Integer = 0
        ' Υπεύθυνοι Καθηγητές Τμήματος
        tvContacts.Nodes(i).Nodes.Add("Υπεύθυνοι Καθηγητές Τμήματος")
        'Δημιουργία Τάξεων Υπεύθυνοι Καθηγητές Τμήματος
        sql = "SELECT userPMP, FullName, userSpecialty, userPrivilages, TeMobile, dtType, dtClass, left(dtclass,1) AS Taxi FROM tblExtraDuties JOIN Teachers ON dtTeacherName=FullName JOIN tblUsers ON userPMP=PMP WHERE dtType=2 and dtApproved=1 ORDER BY Taxi, dtClass, FullName"
        sqlResult_1 = RunSqlAccessR(sql)
        ' Rows are ordered by Taxi, so Rows(0) holds the first grade left in sort order; each pass
        ' builds one grade and deletes its rows. Example: classes A1, A2, B1 give "Τάξη A" with A1
        ' and A2, then "Τάξη B" with B1.
        Do Until sqlResult_1.Rows.Count = 0
            ' YK is one character: the first of Taxi, which is itself the first of dtClass.
            Dim YK As String = Strings.Left(CStr(sqlResult_1.Rows(0).Item("Taxi")), 1)
            tvContacts.Nodes(i).Nodes(j).Nodes.Add("Τάξη " & YK)
            Dim sqlResult_1v2 As DataTable
            Dim sqlResult_1v2_Classes As EnumerableRowCollection(Of Object)

            sqlResult_1v2 = sqlResult_1.Copy()
            sqlResult_1v2_Classes = From classes In sqlResult_1v2 _
                                            Where Strings.Left(classes("dtClass"), 1) = YK _
                                            Select classes("dtClass")
            Dim jj As Integer = 0

            ' Distinct because a class appears once per duty row; jj indexes the class nodes added
            ' under this grade, and each class lists the names from its rows.
            For Each kie As String In sqlResult_1v2_Classes.Distinct

                tvContacts.Nodes(i).Nodes(j).Nodes(MK).Nodes.Add(kie)
                Dim sqlResult_1v2_FullNames As EnumerableRowCollection(Of Object)

                sqlResult_1v2_FullNames = From FullNames In sqlResult_1v2 _
                                            Where FullNames("dtClass") = kie _
                                            Select FullNames("FullName")

                For Each kies1 As String In sqlResult_1v2_FullNames

                    tvContacts.Nodes(i).Nodes(j).Nodes(MK).Nodes(jj).Nodes.Add(kies1)

                Next kies1

                jj += 1
            Next kie

            MK = MK + 1
            ' Taxi is the same first character YK was taken from, so this removes exactly the rows
            ' just shown and the loop moves on to the next grade.
            Dim rowsToDelete As DataRow() = sqlResult_1.Select("Taxi = '" & YK & "'")
            For Each row As DataRow In rowsToDelete
                sqlResult_1.Rows.Remove(row)
            Next

        Loop

        ' Moves j to the next heading, the one for duty type 3.
        j = j + 1

        ' Υπεύθυνοι ΒΔ Τμήματος
        tvContacts.Nodes(i).Nodes.Add("Υπεύθυνοι ΒΔ Τμήματος")
        'Δημιουργία Τάξεων Υπεύθυνοι ΒΔ Τμήματος
        sql = "SELECT userPMP, FullName, userSpecialty, userPrivilages, TeMobile, dtType, dtClass, left(dtclass,1) AS Taxi FROM tblExtraDuties JOIN Teachers ON dtTeacherName=FullName JOIN tblUsers ON userPMP=PMP WHERE dtType=3 and dtApproved=1 ORDER BY Taxi, dtClass, FullName"
        sqlResult_1 = RunSqlAccessR(sql)
        Dim MK_1 As Integer = 0
        ' Same grade-by-grade build as above, for duty type 3, with its own grade counter MK_1.
        Do Until sqlResult_1.Rows.Count = 0
            Dim YK_1 As String = Strings.Left(CStr(sqlResult_1.Rows(0).Item("Taxi")), 1)
            tvContacts.Nodes(i).Nodes(j).Nodes.Add("Τάξη " & YK_1)
            Dim sqlResult_1v2 As DataTable
            Dim sqlResult_1v2_Classes As EnumerableRowCollection(Of Object)

            sqlResult_1v2 = sqlResult_1.Copy()
            sqlResult_1v2_Classes = From classes In sqlResult_1v2 _
                                            Where Strings.Left(classes("dtClass"), 1) = YK_1 _
                                            Select classes("dtClass")
            Dim jj As Integer = 0

            For Each kie As String In sqlResult_1v2_Classes.Distinct

                tvContacts.Nodes(i).Nodes(j).Nodes(MK_1).Nodes.Add(kie)
                Dim sqlResult_1v2_FullNames As EnumerableRowCollection(Of Object)

                sqlResult_1v2_FullNames = From FullNames In sqlResult_1v2 _
                                            Where FullNames("dtClass") = kie _
                                            Select FullNames("FullName")

                For Each kies1 As String In sqlResult_1v2_FullNames

                    tvContacts.Nodes(i).Nodes(j).Nodes(MK_1).Nodes(jj).Nodes.Add(kies1)

                Next kies1

                jj += 1
            Next kie
            MK_1 = MK_1 + 1
            Dim rowsToDelete As DataRow() = sqlResult_1.Select("Taxi = '" & YK_1 & "'")
            For Each row As DataRow In rowsToDelete
                sqlResult_1.Rows.Remove(row)
            Next

        Loop

        ' j now points at the "Διδάσκοντες" heading added next; MK_2 counts its grade nodes across
        ' both student queries below.
        j = j + 1

        ' Create Teachers
        Dim MK_2 As Integer = 0
        tvContacts.Nodes(i).Nodes.Add("Διδάσκοντες")
        ' Students whose AM is at most AM_Length long; longer ones are handled by the second query
        ' under one extra node.
        sql = "SELECT Class, AM, LastName, FirstName FROM Students WHERE Class<>'' AND LEN(AM)<=" & AM_Length & " ORDER BY Class, LastName, FirstName, AM"
        sqlResult_1 = RunSqlAccessR(sql)
        Do Until sqlResult_1.Rows.Count = 0
            ' Each pass takes the first character of the first remaining class as the grade. The
            ' class query yields one value per student, so grp records the classes already given a
            ' node.
            Dim YK As String = Strings.Left(CStr(sqlResult_1.Rows.Item(0).Item("Class")), 1)
            tvContacts.Nodes(i).Nodes(j).Nodes.Add("Τάξη " & YK)
            Dim sqlResult_1v2 As DataTable
            Dim sqlResult_1v2_Classes As EnumerableRowCollection(Of Object)
            sqlResult_1v2 = sqlResult_1.Copy()

            sqlResult_1v2_Classes = From classes In sqlResult_1v2 _
                Where Strings.Left(classes("Class"), 1) = YK _
                Select classes("Class")
            Dim grp() As String = Nothing
            Dim jj As Integer = 0

            For Each kie As String In sqlResult_1v2_Classes
                If IsNothing(grp) OrElse Not grp.Contains(kie) Then
                    If IsNothing(grp) Then
                        ReDim grp(0)
                        grp(0) = kie
                    Else
                        ' Grows grp by one: the new upper bound equals the old length, so length 2
                        ' becomes 3 and the class goes into grp(2).
                        ReDim Preserve grp(grp.Length)
                        grp(grp.Length - 1) = kie
                    End If

                    tvContacts.Nodes(i).Nodes(j).Nodes(MK_2).Nodes.Add(kie)

                    ' The label joins AM, last name and first name; AM alone is kept for the
                    ' lookups below.
                    Dim sqlResult_1v2_FullNames = From FullNames In sqlResult_1v2 _
                                                Where FullNames("Class") = kie _
                                                Select AM = FullNames("AM"), FullName = FullNames("AM") & " " & FullNames("LastName") & " " & FullNames("FirstName")

                    Dim ii As Integer = 0
                    For Each kies1 In sqlResult_1v2_FullNames


                        tvContacts.Nodes(i).Nodes(j).Nodes(MK_2).Nodes(jj).Nodes.Add(kies1.FullName)
                        ' Finds the student's StudentIDs by comparing the last AM_Length
                        ' characters of each AM in Students_ with this AM.
                        Dim sqlResult_2v2_Students As List(Of Object) = _
                            (From st In Students_ Where Strings.Right(st("AM"), AM_Length) = kies1.AM Select st("StudentID")).ToList()
                        Dim sqlResult_2v2_StudentChoices As EnumerableRowCollection(Of Object) = _
                            From ch In StudentChoices_ Where sqlResult_2v2_Students.Contains(ch("StudentID")) Select ch("Choice")
                        Dim sqlResult_2v2_Students2 As EnumerableRowCollection(Of Object) = _
                            From st In Students_ Where sqlResult_2v2_Students.Contains(st("StudentID")) Select st("Class")
                        ' The codes the student belongs to are its Choice values plus its Class
                        ' values, with repeats dropped by Union; each TimeTable_ row whose TmSynd
                        ' is one of them contributes its TeacherName.
                        Dim sqlResult_2v2_Synds As List(Of Object) = sqlResult_2v2_StudentChoices.Union(sqlResult_2v2_Students2).ToList()
                        Dim sqlResult_2v2_TeacherNames As EnumerableRowCollection(Of Object)


                        sqlResult_2v2_TeacherNames = From tt In TimeTable_ _
                                               Where sqlResult_2v2_Synds.Contains(tt("TmSynd")) _
                                               Order By tt("TeacherName"), tt("Subject") _
                                               Select tt("TeacherName")
                        ' Each teacher name is listed once under the student.
                        For Each tn As Object In sqlResult_2v2_TeacherNames.Distinct
                            tvContacts.Nodes(i).Nodes(j).Nodes(MK_2).Nodes(jj).Nodes(ii).Nodes.Add(tn)
                        Next
                        ii += 1
                    Next kies1
                    jj += 1
                End If
            Next kie
            MK_2 = MK_2 + 1
            ' grp is never Nothing here: the first row's class always starts with YK, so at least
            ' one class was recorded.
            For Each Group As String In grp
                Dim rowsToDelete As DataRow() = sqlResult_1.Select("Class = '" & Group & "'")
                For Each row As DataRow In rowsToDelete
                    sqlResult_1.Rows.Remove(row)
                Next
            Next

        Loop
        ' Students whose AM is longer than AM_Length. No grade filter is applied, so the first
        ' pass takes every class and all rows go under one "Τάξεις Στήριξης" node that continues
        ' MK_2 after the grade nodes.
        sql = "SELECT Class, AM, LastName, FirstName FROM Students WHERE Class<>'' AND LEN(AM)>" & AM_Length & " ORDER BY Class, LastName, FirstName, AM"
        sqlResult_1 = RunSqlAccessR(sql)
        Dim YK1 As String
        Do Until sqlResult_1.Rows.Count = 0
            YK1 = Strings.Left(CStr(sqlResult_1.Rows(0).Item("Class")), 1)
            tvContacts.Nodes(i).Nodes(j).Nodes.Add("Τάξεις Στήριξης")
            Dim sqlResult_1v2 As DataTable
            Dim sqlResult_1v2_Classes As EnumerableRowCollection(Of Object)

            sqlResult_1v2 = sqlResult_1.Copy()
            sqlResult_1v2_Classes = From classes In sqlResult_1v2 _
                                            Select classes("Class")
            Dim grp() As String = Nothing
            Dim jj As Integer = 0

            For Each kie As String In sqlResult_1v2_Classes
                If IsNothing(grp) OrElse Not grp.Contains(kie) Then
                    If IsNothing(grp) Then
                        ReDim grp(0)
                        grp(0) = kie
                    Else
                        ReDim Preserve grp(grp.Length)
                        grp(grp.Length - 1) = kie
                    End If

                    tvContacts.Nodes(i).Nodes(j).Nodes(MK_2).Nodes.Add(kie)

                    ' The label shows only the first AM_Length characters of AM, while the
                    ' Students_ lookup below matches the full AM exactly.
                    Dim sqlResult_1v2_FullNames = From FullNames In sqlResult_1v2 _
                                                Where FullNames("Class") = kie _
                                                Select AM = FullNames("AM"), FullName = Strings.Left(FullNames("AM"), AM_Length) & " " & FullNames("LastName") & " " & FullNames("FirstName")

                    Dim ii As Integer = 0
                    For Each kies1 In sqlResult_1v2_FullNames


                        tvContacts.Nodes(i).Nodes(j).Nodes(MK_2).Nodes(jj).Nodes.Add(kies1.FullName)
                        Dim sqlResult_2v2_Students As List(Of Object) = _
                            (From st In Students_ Where st("AM") = kies1.AM Select st("StudentID")).ToList()
                        Dim sqlResult_2v2_StudentChoices As EnumerableRowCollection(Of Object) = _
                            From ch In StudentChoices_ Where sqlResult_2v2_Students.Contains(ch("StudentID")) Select ch("Choice")
                        Dim sqlResult_2v2_Students2 As EnumerableRowCollection(Of Object) = _
                            From st In Students_ Where sqlResult_2v2_Students.Contains(st("StudentID")) Select st("Class")
                        Dim sqlResult_2v2_Synds As List(Of Object) = sqlResult_2v2_StudentChoices.Union(sqlResult_2v2_Students2).ToList()
                        Dim sqlResult_2v2_TeacherNames As EnumerableRowCollection(Of Object)


                        sqlResult_2v2_TeacherNames = From tt In TimeTable_ _
                                               Where sqlResult_2v2_Synds.Contains(tt("TmSynd")) _
                                               Order By tt("TeacherName"), tt("Subject") _
                                               Select tt("TeacherName")
                        For Each tn As Object In sqlResult_2v2_TeacherNames.Distinct
                            tvContacts.Nodes(i).Nodes(j).Nodes(MK_2).Nodes(jj).Nodes(ii).Nodes.Add(tn)
                        Next
                        ii += 1
                    Next kies1

                    jj += 1
                End If
            Next kie
            MK_2 = MK_2 + 1
            For Each Group As String In grp
                Dim rowsToDelete As DataRow() = sqlResult_1.Select("Class = '" & Group & "'")
                For Each row As DataRow In rowsToDelete
                    sqlResult_1.Rows.Remove(row)
                Next
            Next

        Loop
        j = j + 1
        ' i becomes 2, the index the students node will take.
        i = i + 1

        ' Create Students
        j = 0
        Dim bem As Integer
        ' Classes having at least one student whose registration has DefaultTel not 0, one row
        ' each because of DISTINCT.
        sql = "SELECT DISTINCT(Class) FROM Students WHERE AM IN (SELECT [AM] FROM [tblRegistration_Students] WHERE DefaultTel<>0) ORDER BY Class"
        sqlResult_1 = RunSqlAccessR(sql)

        sql = "SELECT AM, StMobNo, F_MobPhone, M_MobPhone, DefaultTel FROM tblRegistration_Students"
        sqlResult_2 = RunSqlAccessR(sql)

        bem = 0
        ' Each pass builds one grade node at index bem; the "Μαθητές" node is added on the first
        ' pass only, so it is absent when no class qualifies.
        Do Until sqlResult_1.Rows.Count = 0
            If bem = 0 Then
                tvContacts.Nodes.Add("Μαθητές")
            End If
            Dim YK As String = Strings.Left(CStr(sqlResult_1.Rows.Item(0).Item("Class")), 1)
            tvContacts.Nodes(i).Nodes.Add("Τάξη " & YK)
            Dim sqlResult_1v2 As DataTable
            Dim sqlResult_1v2_Classes As EnumerableRowCollection(Of Object)

            sqlResult_1v2 = sqlResult_1.Copy()

            sqlResult_1v2_Classes = From classes In sqlResult_1v2 _
                                            Where Strings.Left(classes("Class"), 1) = YK _
                                            Select classes("Class")

            Dim kk As Integer = 0
            For Each kie As String In sqlResult_1v2_Classes
                ' bem indexes the grade node just added under the students node.
                tvContacts.Nodes(i).Nodes(bem).Nodes.Add(kie)
                ' Removing from sqlResult_1 is allowed while this loop reads the copy; kk indexes
                ' the class nodes of the current grade.
                Dim rowsToDelete As DataRow() = sqlResult_1.Select("Class = '" & kie & "'")
                For Each row As DataRow In rowsToDelete
                    sqlResult_1.Rows.Remove(row)
                Next

                ' Only students with DefaultTel not 0 are listed, labelled AM, last name, first
                ' name, the form AddToDatabase splits at the first space to find AM.
                sql = "SELECT Students.AM, Students.LastName, Students.FirstName FROM Students JOIN tblRegistration_Students on Students.AM=tblRegistration_Students.AM WHERE DefaultTel<>0 AND Class='" & Replace(kie, "'", "''") & "' ORDER BY LastName, FirstName, Students.AM"
                Dim sqlStd As DataTable = RunSqlAccessR(sql)

                For Each row As DataRow In sqlStd.Rows
                    Dim s As String = row.Item("AM") & " " & row.Item("LastName") & " " & row.Item("FirstName")
                    tvContacts.Nodes(i).Nodes(bem).Nodes(kk).Nodes.Add(s)
                Next
                kk = kk + 1
            Next kie
            bem = bem + 1
        Loop
        i = i + 1


        ' Δημιουργία των ομάδων από sqlResult_Recreate.
        ' Πρώτα βλέπω ποιά ομάδα δημιουργώ στο Node_Text.

        i = i - 1
        ' i has been stepped back to 2, the students node, which is the last top-level node when
        ' any class qualified, so the i + 1 after each group is added lands on that group.
        Dim LastNode_Text As String = ""
        Dim LastChild1_Node_Text As String = ""
        Dim LastChild2_Node_Text As String = ""
        Dim LastChild3_Node_Text As String = ""
        Dim k As Integer = 0
        Dim blnLastGroupisSafe As Boolean = True
        ' Rows arrive in the tree order GetGroupsToRecreate walked, so comparing each row's texts
        ' with the previous row's finds the shallowest level that changed; that level gets a new
        ' node and every deeper non-empty text is added beneath it. j and k index the current
        ' second- and third-level nodes of the group at i.
        If Not IsNothing(sqlResult_Recreate) Then
            For Each row As DataRow In sqlResult_Recreate.Rows
                ' Trace: rows (G,A,X,""), (G,A,Y,""), (G,B,"","") add G with A and X, then Y under
                ' A with k = 1, then B with j = 1.
                If LastNode_Text = "" Or LastNode_Text <> row.Item("Node_Text") Then
                    LastNode_Text = row.Item("Node_Text")
                    tvContacts.Nodes.Add(LastNode_Text)
                    i = i + 1
                    LastChild1_Node_Text = row.Item("Child1_Node_Text")
                    j = 0
                    If Not LastChild1_Node_Text = "" Then
                        tvContacts.Nodes(i).Nodes.Add(LastChild1_Node_Text)
                    End If
                    LastChild2_Node_Text = row.Item("Child2_Node_Text")
                    k = 0
                    If Not LastChild2_Node_Text = "" Then
                        tvContacts.Nodes(i).Nodes(j).Nodes.Add(LastChild2_Node_Text)
                    End If
                    LastChild3_Node_Text = row.Item("Child3_Node_Text")
                    If Not LastChild3_Node_Text = "" Then
                        tvContacts.Nodes(i).Nodes(j).Nodes(k).Nodes.Add(LastChild3_Node_Text)
                    End If
                Else
                    If LastChild1_Node_Text = "" Or LastChild1_Node_Text <> row.Item("Child1_Node_Text") Then
                        LastChild1_Node_Text = row.Item("Child1_Node_Text")
                        If Not LastChild1_Node_Text = "" Then
                            tvContacts.Nodes(i).Nodes.Add(LastChild1_Node_Text)
                            j = j + 1
                        End If
                        LastChild2_Node_Text = row.Item("Child2_Node_Text")
                        k = 0
                        If Not LastChild2_Node_Text = "" Then
                            tvContacts.Nodes(i).Nodes(j).Nodes.Add(LastChild2_Node_Text)
                        End If
                        LastChild3_Node_Text = row.Item("Child3_Node_Text")
                        If Not LastChild3_Node_Text = "" Then
                            tvContacts.Nodes(i).Nodes(j).Nodes(k).Nodes.Add(LastChild3_Node_Text)
                        End If
                    Else
                        If LastChild2_Node_Text = "" Or LastChild2_Node_Text <> row.Item("Child2_Node_Text") Then
                            LastChild2_Node_Text = row.Item("Child2_Node_Text")
                            If Not LastChild2_Node_Text = "" Then
                                tvContacts.Nodes(i).Nodes(j).Nodes.Add(LastChild2_Node_Text)
                                k = k + 1
                            End If
                            LastChild3_Node_Text = row.Item("Child3_Node_Text")
                            If Not LastChild3_Node_Text = "" Then
                                tvContacts.Nodes(i).Nodes(j).Nodes(k).Nodes.Add(LastChild3_Node_Text)
                            End If
                        Else
                            ' Only the fourth level differs, so a non-empty text joins the current
                            ' third-level node.
                            LastChild3_Node_Text = row.Item("Child3_Node_Text")
                            If Not LastChild3_Node_Text = "" Then
                                tvContacts.Nodes(i).Nodes(j).Nodes(k).Nodes.Add(LastChild3_Node_Text)
                            End If
                        End If
                    End If
                End If

            Next row
        End If

        tvContacts.EndUpdate()
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Records each checked top-level node as rows of texts, one per path from it down to a leaf or
    ''' to the fourth level; children of a fourth-level node are not recorded, and unused levels
    ''' hold "". Checked states below the top level are not read.
    ''' </summary>
    Private Sub GetGroupsToRecreate()

        ' Example: checked G with child A whose children are leaves X and Y gives (G,A,X,"") and
        ' (G,A,Y,"").
        sqlResult_Recreate = New DataTable
        sqlResult_Recreate.Columns.Add("Node_Text", Type.GetType("System.String"))
        sqlResult_Recreate.Columns.Add("Child1_Node_Text", Type.GetType("System.String"))
        sqlResult_Recreate.Columns.Add("Child2_Node_Text", Type.GetType("System.String"))
        sqlResult_Recreate.Columns.Add("Child3_Node_Text", Type.GetType("System.String"))
        Dim Node_Text As String = ""
        Dim Child1_Node_Text As String = ""
        Dim Child2_Node_Text As String = ""
        Dim Child3_Node_Text As String = ""
        ' tvContacts.Nodes holds only top-level nodes, so the Parent test below is always true.
        For Each child As TreeNode In tvContacts.Nodes
            If child.Checked = True Then
                If IsNothing(child.Parent) Then
                    Node_Text = child.Text
                    Child1_Node_Text = ""
                    Child2_Node_Text = ""
                    Child3_Node_Text = ""
                    If child.Nodes.Count > 0 Then
                        For Each childchild As TreeNode In child.Nodes
                            Child1_Node_Text = childchild.Text
                            Child2_Node_Text = ""
                            Child3_Node_Text = ""
                            If childchild.Nodes.Count > 0 Then
                                For Each childchildchild As TreeNode In childchild.Nodes
                                    Child2_Node_Text = childchildchild.Text
                                    Child3_Node_Text = ""
                                    If childchildchild.Nodes.Count > 0 Then
                                        For Each scc As TreeNode In childchildchild.Nodes
                                            Child3_Node_Text = scc.Text
                                            Dim newrow As DataRow = sqlResult_Recreate.NewRow
                                            newrow.Item("Node_Text") = Node_Text
                                            newrow.Item("Child1_Node_Text") = Child1_Node_Text
                                            newrow.Item("Child2_Node_Text") = Child2_Node_Text
                                            newrow.Item("Child3_Node_Text") = Child3_Node_Text
                                            sqlResult_Recreate.Rows.Add(newrow)
                                        Next
                                    Else
                                        Dim newrow As DataRow = sqlResult_Recreate.NewRow
                                        newrow.Item("Node_Text") = Node_Text
                                        newrow.Item("Child1_Node_Text") = Child1_Node_Text
                                        newrow.Item("Child2_Node_Text") = Child2_Node_Text
                                        newrow.Item("Child3_Node_Text") = Child3_Node_Text
                                        sqlResult_Recreate.Rows.Add(newrow)
                                    End If
                                Next
                            Else
                                Dim newrow As DataRow = sqlResult_Recreate.NewRow
                                newrow.Item("Node_Text") = Node_Text
                                newrow.Item("Child1_Node_Text") = Child1_Node_Text
                                newrow.Item("Child2_Node_Text") = Child2_Node_Text
                                newrow.Item("Child3_Node_Text") = Child3_Node_Text
                                sqlResult_Recreate.Rows.Add(newrow)
                            End If
                        Next
                    Else
                        ' A checked group with no children still gives one row holding only
                        ' Node_Text, so it is rebuilt as an empty group.
                        Dim newrow As DataRow = sqlResult_Recreate.NewRow
                        newrow.Item("Node_Text") = Node_Text
                        newrow.Item("Child1_Node_Text") = Child1_Node_Text
                        newrow.Item("Child2_Node_Text") = Child2_Node_Text
                        newrow.Item("Child3_Node_Text") = Child3_Node_Text
                        sqlResult_Recreate.Rows.Add(newrow)
                    End If
                End If
            End If
        Next

    End Sub
    Public Sub TvContacts_ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvContacts.ItemDrag
        ' The TreeNode itself is the drag data; Ctrl held at drag start chooses copy, otherwise
        ' move.
        If My.Computer.Keyboard.CtrlKeyDown Then
            ' Set the drag node and initiate the DragDrop
            DoDragDrop(e.Item, DragDropEffects.Copy)

        Else
            ' Set the drag node and initiate the DragDrop
            DoDragDrop(e.Item, DragDropEffects.Move)
        End If
    End Sub

    Public Sub TvContacts_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvContacts.DragEnter
        ' The format string is TreeNode's full type name, so only dragged tree nodes are accepted;
        ' Ctrl decides copy or move as in ItemDrag.
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            If My.Computer.Keyboard.CtrlKeyDown Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Selects the node under the pointer, since DragDrop reads its target from SelectedNode.
    ''' </summary>
    Public Sub TvContacts_DragOver(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvContacts.DragOver
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then

            Dim tView As TreeView = CType(sender, TreeView)

            ' give the treeview an opportunity to select the node we're hovering
            ' over.
            Dim pt As Point
            ' e.X and e.Y are screen coordinates; GetNodeAt needs client coordinates.
            pt = CType(sender, TreeView).PointToClient(New Point(e.X, e.Y))

            Dim tNode As TreeNode
            tNode = tView.GetNodeAt(pt)

            ' The effect is recomputed only when the hovered node changes.
            If Not tView.SelectedNode Is tNode Then
                tView.SelectedNode = tNode

                ' if the node we're hovering over is the node being dragged
                ' or one of its children, don't allow the drop.
                Dim dragNode As TreeNode
                dragNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)

                ' Walks from the hovered node up to the root; meeting dragNode means the target is
                ' the dragged node or lies in its subtree.
                While Not tNode Is Nothing
                    If tNode Is dragNode Then
                        e.Effect = DragDropEffects.None
                        Return
                    Else
                        tNode = tNode.Parent
                    End If
                End While

                If My.Computer.Keyboard.CtrlKeyDown Then
                    e.Effect = DragDropEffects.Copy
                Else
                    e.Effect = DragDropEffects.Move
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Drops onto the node DragOver selected, or at the end of the top level when nothing is
    ''' selected.
    ''' </summary>
    Public Sub TvContacts_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvContacts.DragDrop
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then

            Dim tv As TreeView = CType(sender, TreeView)
            Dim dragNode As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
            Dim tnSelected As TreeNode = tv.SelectedNode

            ' Clone copies the node with its subtree; a move detaches the original first, because
            ' a node still in a collection cannot be added to another.
            If tnSelected Is Nothing Then
                If Not My.Computer.Keyboard.CtrlKeyDown Then
                    ' Remove the drag node from its current location
                    dragNode.Remove()
                Else
                    dragNode = CType(dragNode.Clone(), TreeNode)
                End If
                ' add the node on the treeview end (no parent)
                tv.Nodes.Add(dragNode)
            Else
                ' Two nodes with the same FullPath, the dragged node itself or a sibling with the
                ' same text, count as the same place and nothing moves.
                If Not tnSelected.FullPath = dragNode.FullPath Then
                    Dim ind1 As Integer = tnSelected.Index
                    Dim ind2 As Integer = dragNode.Index
                    Dim ind As Integer = ind1
                    If Not My.Computer.Keyboard.CtrlKeyDown Then
                        ' Remove the drag node from its current location
                        dragNode.Remove()
                    Else
                        dragNode = CType(dragNode.Clone(), TreeNode)
                    End If
                    ' The position is the target's own index among its siblings, not a place among
                    ' its children, or their end when there are fewer (Windows clamps; Mono refuses).
                    tnSelected.Nodes.Insert(Math.Min(ind, tnSelected.Nodes.Count), dragNode)

                End If
            End If
            ' In the unchanged case this only reselects the dragged node.
            dragNode.EnsureVisible()    'ensure the dragged node is visible
            tv.SelectedNode = dragNode
        End If
    End Sub

    ''' <summary>
    ''' Rewrites tblSMSGroups from scratch: all rows are deleted, the identity seed is reset with
    ''' the SQL Server DBCC command, and every node is written depth-first by AddToDatabase.
    ''' </summary>
    Private Sub CreateDatabaseTable()
        Dim sql As String
        Dim index As String
        Me.Cursor = Cursors.WaitCursor
        sql = "DELETE FROM tblSMSGroups"
        RunSqlAccessR(sql)
        sql = "DBCC CHECKIDENT(tblSMSGroups, RESEED, 0);"
        RunSqlAccessR(sql)
        ' GetNodeCount(True) counts nodes at all depths, and AddToDatabase steps the bar once per
        ' node, so the bar ends exactly at Maximum.
        ProgressBar1.Maximum = tvContacts.GetNodeCount(True)
        ProgressBar1.Value = 0
        For Each node As TreeNode In tvContacts.Nodes
            ' The root's position starts the dotted ItemNumber, e.g. "2." for the third root.
            index = node.Index & "."
            AddToDatabase(node, index)
        Next
        ProgressBar1.Value = 0
        MsgBox("Οι ομάδες αποθηκεύτηκαν με επιτυχία", vbInformation, "Αποθήκευση")
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Writes n with ItNb as its ItemNumber, then recurses into its children with ItNb plus their
    ''' index: the second child of "0.3." gets "0.3.1.". TreeViewFill later rebuilds depth from the
    ''' dot count.
    ''' </summary>
    Private Sub AddToDatabase(n As TreeNode, ItNb As String)
        ProgressBar1.Value += 1
        Dim sql As String
        Dim sqlResult_1 As DataTable
        Dim sqlResult_2 As DataTable
        Dim FullName, AM As String
        FullName = n.Text

        ' A leaf whose text equals the FullName of a teacher with a mobile takes that TeMobile;
        ' this check comes before the student one.
        sql = "SELECT userPMP, FullName, userSpecialty, userPrivilages, TeMobile FROM tblUsers JOIN Teachers on userPMP=PMP WHERE TeMobile<>'' AND FullName='" & Replace(FullName, "'", "''") & "' ORDER BY FullName"
        sqlResult_1 = RunSqlAccessR(sql)

        ' Student labels start with AM and a space. InStr gives the space's 1-based position, so
        ' the prefix keeps the space: "1234 X Y" yields "1234 ". Text without a space gives an
        ' empty AM.
        AM = Strings.Left(FullName, InStr(FullName, " "))
        sql = "SELECT AM, StMobNo, F_MobPhone, M_MobPhone, DefaultTel FROM tblRegistration_Students WHERE AM='" & Replace(AM, "'", "''") & "'"
        sqlResult_2 = RunSqlAccessR(sql)

        ' Nodes with children never get a number, even when their text matches a teacher or
        ' student; the last branch stores them with empty Arguments.
        If sqlResult_1.Rows.Count > 0 And n.Nodes.Count = 0 Then
            sql = "INSERT INTO tblSMSGroups (ItemNumber, ItemText, Arguments) SELECT '" & ItNb & "', '" & Replace(FullName, "'", "''") & "', '" & sqlResult_1.Rows(0).Item("TeMobile") & "';"
            RunSqlAccessR(sql)
        ElseIf sqlResult_2.Rows.Count > 0 And n.Nodes.Count = 0 Then
            Dim Phone As String = ""
            ' DefaultTel 1, 2 or 3 picks StMobNo, F_MobPhone or M_MobPhone; any other value takes
            ' the first non-empty of F_MobPhone, M_MobPhone, StMobNo and leaves Phone empty when
            ' all three are.
            Select Case sqlResult_2.Rows(0).Item("DefaultTel").ToString
                Case 1
                    Phone = sqlResult_2.Rows(0).Item("StMobNo")
                Case 2
                    Phone = sqlResult_2.Rows(0).Item("F_MobPhone")
                Case 3
                    Phone = sqlResult_2.Rows(0).Item("M_MobPhone")
                Case Else
                    If sqlResult_2.Rows(0).Item("F_MobPhone") <> "" Then
                        Phone = sqlResult_2.Rows(0).Item("F_MobPhone")
                    ElseIf sqlResult_2.Rows(0).Item("M_MobPhone") <> "" Then
                        Phone = sqlResult_2.Rows(0).Item("M_MobPhone")
                    ElseIf sqlResult_2.Rows(0).Item("StMobNo") <> "" Then
                        Phone = sqlResult_2.Rows(0).Item("StMobNo")
                    End If
            End Select
            sql = "INSERT INTO tblSMSGroups (ItemNumber, ItemText, Arguments) SELECT '" & ItNb & "', '" & Replace(FullName, "'", "''") & "', '" & Replace(Phone, "'", "''") & "';"
            RunSqlAccessR(sql)
        Else
            sql = "INSERT INTO tblSMSGroups (ItemNumber, ItemText, Arguments) SELECT '" & ItNb & "', '" & Replace(FullName, "'", "''") & "', '" & "';"
            RunSqlAccessR(sql)

        End If
        For Each child As TreeNode In n.Nodes
            AddToDatabase(child, (ItNb & child.Index & "."))
        Next
    End Sub

    ''' <summary>
    ''' The NULL phone columns are set to '' before saving so that AddToDatabase's phone choice and
    ''' its &lt;&gt; "" tests read strings rather than DBNull.
    ''' </summary>
    Private Sub CmdSaveChanges_Click(sender As System.Object, e As System.EventArgs) Handles cmdSaveChanges.Click
        Me.Cursor = Cursors.WaitCursor

        Dim sql As String

        sql = "UPDATE tblRegistration_Students SET StMobNo = '' WHERE StMobNo IS NULL;"
        RunSqlAccessR(sql)
        sql = "UPDATE tblRegistration_Students SET F_MobPhone = '' WHERE F_MobPhone IS NULL;"
        RunSqlAccessR(sql)
        sql = "UPDATE tblRegistration_Students SET M_MobPhone = '' WHERE M_MobPhone IS NULL;"
        RunSqlAccessR(sql)

        CreateDatabaseTable()

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Writes n and its subtree with explicit aa and parent ids: each node takes one more than the
    ''' current maximum aa (1 for an empty table) and passes its own aa to its children as their
    ''' parent; AddNode reads these columns back.
    ''' </summary>
    Private Sub SaveNodeToDatabase(n As TreeNode, parent As Integer)
        Dim sql As String
        Dim sqlResult As DataTable
        Dim aa As Integer

        ' The maximum is re-read before every insert, so ids keep increasing across the recursive
        ' calls.
        sql = "SELECT max(aa) AS max_aa FROM tblSMSGroups"
        sqlResult = RunSqlAccessR(sql)

        Dim max_aa As Integer = 0
        If sqlResult.Rows.Count > 0 Then
            If Not IsDBNull(sqlResult.Rows(0).Item("max_aa")) Then max_aa = sqlResult.Rows(0).Item("max_aa")
        End If

        aa = max_aa + 1

        sql = "INSERT INTO tblSMSGroups (aa, parent, owner_am_pmp, ItemText, auto) VALUES (" & aa & ", " & parent & ", '', '" & Replace(n.Text, "'", "''") & "', " & 1 & ");"
        RunSqlAccessR(sql)

        For Each child As TreeNode In n.Nodes
            SaveNodeToDatabase(child, aa)
        Next
    End Sub

    Private Sub CmdDelete_Click(sender As System.Object, e As System.EventArgs) Handles cmdDelete.Click
        If Not IsNothing(tvContacts.SelectedNode) Then
            ' Remove takes the node's whole subtree with it; the database is untouched until the
            ' tree is saved.
            tvContacts.SelectedNode.Remove()
        End If

    End Sub

    Private Sub CmdNew_Click(sender As System.Object, e As System.EventArgs) Handles cmdNew.Click
        Dim s As String

        s = InputBox("Πληκτρολογήστε το όνομα της νέας καταχώρησης", "Νέα Καταχώρηση", "Νέα Καταχώρηση")

        ' InputBox returns an empty string on Cancel, so cancelling and an empty entry both add
        ' nothing.
        If s <> "" Then

            ' The new node goes under the selected node, or at the top level when nothing is
            ' selected; only in the first case is it revealed and selected.
            If Not IsNothing(tvContacts.SelectedNode) Then
                tvContacts.SelectedNode.Nodes.Add(s)
            Else
                tvContacts.Nodes.Add(s)
            End If

            If Not IsNothing(tvContacts.SelectedNode) Then
                ' Nodes(Count - 1) is the child just added, because Add appends at the end.
                tvContacts.SelectedNode.Nodes(tvContacts.SelectedNode.Nodes.Count - 1).EnsureVisible()
                tvContacts.SelectedNode = tvContacts.SelectedNode.Nodes(tvContacts.SelectedNode.Nodes.Count - 1)
            End If

        End If

    End Sub

    Private Sub CmdEdit_Click(sender As System.Object, e As System.EventArgs) Handles cmdEdit.Click

        If Not IsNothing(tvContacts.SelectedNode) Then
            Dim s As String
            s = InputBox("Πληκτρολογήστε το νέο όνομα της καταχώρησης", "Αλλαγή Ονόματος Καταχώρησης", tvContacts.SelectedNode.Text)

            ' An empty answer, including Cancel, keeps the old name.
            If s <> "" Then

                tvContacts.SelectedNode.Text = s

            End If

        End If

    End Sub

    ''' <summary>
    ''' Copies every checked leaf of the tree into the selected node through transferNode, starting
    ''' from the top level.
    ''' </summary>
    Private Sub cmdCopySelected_Click(sender As Object, e As EventArgs) Handles cmdCopySelected.Click
        With tvContacts
            If IsNothing(.SelectedNode) Then
                MsgBox("Exit")
                Exit Sub
            Else
                Dim targetNode As TreeNode = .SelectedNode
                Dim workingNodes As TreeNodeCollection = .Nodes
                transferNode(workingNodes, targetNode)

            End If
        End With


    End Sub
    ''' <summary>
    ''' Walks the collection depth-first. A node with children is entered only when its text differs
    ''' from the target's, so the target's own children, including clones already inserted into it,
    ''' are not walked.
    ''' </summary>
    Sub transferNode(ByVal workingNodes As TreeNodeCollection, ByVal targetNode As TreeNode)
        For Each WN As TreeNode In workingNodes
            If WN.Nodes.Count > 0 And WN.Text <> targetNode.Text Then
                ' Reassigning workingNodes only hands the children to the recursive call; this For
                ' Each keeps enumerating the collection it started with.
                workingNodes = WN.Nodes
                transferNode(workingNodes, targetNode)
            End If
            ' Only checked leaves are copied, as clones inserted at the target's own sibling
            ' index, or at the end when the target has fewer children (Windows clamps such an
            ' index; Mono refuses it).
            If WN.Checked And WN.Nodes.Count = 0 Then
                Dim CopyNode As TreeNode = WN
                Dim newIndx As Integer
                ' A leaf with the target's FullPath, the target itself or a sibling with the same
                ' text, is not copied.
                If Not targetNode.FullPath = CopyNode.FullPath Then
                    Dim newNode As TreeNode = CopyNode.Clone
                    Dim ind1 As Integer = targetNode.Index
                    Dim ind2 As Integer = CopyNode.Index
                    newIndx = ind1
                    targetNode.Nodes.Insert(Math.Min(newIndx, targetNode.Nodes.Count), newNode)
                End If
            End If
        Next
    End Sub

End Class
