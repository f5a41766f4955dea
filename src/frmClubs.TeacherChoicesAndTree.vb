Partial Public Class frmClubs
    Inherits System.Windows.Forms.Form

#Region "frmClubs Teachers"
    Private Sub LoaddgvTeacherClubs()

        'Merge Teachers with tblClubsTeachers
        '------------------------------------
        Dim qTeachers = From te In Teachers_.AsEnumerable()
                        Group Join tc In tblClubsTeachers_.AsEnumerable()
                            On te("FullName") Equals tc("TeacherName")
                            Into Group
                        From tc In Group.DefaultIfEmpty()
                        Order By te("FullName")
                        Select FullName = te("FullName"), ClubsID = If(tc Is Nothing, "", tc("ClubsID")), Supervisor = If(tc Is Nothing, False, tc("Supervisor"))

        'Convert to DataTable, add a DataRow and a Column
        Dim dt As New DataTable
        dt.Columns.Add("Όνομα Καθηγητή", GetType(String))
        dt.Columns.Add("Όμιλος", GetType(String))
        dt.Columns.Add("Υπεύθυνος", GetType(Boolean))

        'load up dgv with teacher clubs
        For Each q In qTeachers
            Dim rowNew As DataRow = dt.NewRow()
            rowNew("Όνομα Καθηγητή") = q.FullName
            ' Val of an empty string is 0, so teachers with no row in tblClubsTeachers_ take the
            ' else branch and keep the empty ClubsID.
            If Not IsDBNull(q.ClubsID) AndAlso Val(q.ClubsID) <> 0 Then   'if not empty or error(0)
                Dim qClubName = From tc In tblClubs_.AsEnumerable
                                Where tc.Field(Of Integer)("tblClubsID") = q.ClubsID
                                Select tc("Name")
                ' A ClubsID with no matching club shows an empty club name.
                If qClubName.Count > 0 Then
                    rowNew("Όμιλος") = qClubName(0)  'the first element of clubs
                Else
                    rowNew("Όμιλος") = ""
                End If
            Else
                rowNew("Όμιλος") = q.ClubsID
            End If
            rowNew("Υπεύθυνος") = q.Supervisor

            dt.Rows.Add(rowNew)
        Next

        ' The column order above fixes the grid indices used by the mouse handler: 0 name, 1 club,
        ' 2 supervisor.
        Me.dgvTeachersClubChoices.DataSource = dt
        Me.dgvTeachersClubChoices.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
    End Sub

    Private Sub DgvTeachersClubChoices_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgvTeachersClubChoices.MouseDown
        'Look for a right-click or left-click on a cell
        If e.Button = MouseButtons.Right Then
            Me.Cursor = Cursors.WaitCursor
            ' Items are cleared on every right-click, so the menu only has entries after a click
            ' on a club cell.
            Me.cmsTeacherClubs.Items.Clear()
            Dim hti As DataGridView.HitTestInfo = Me.dgvTeachersClubChoices.HitTest(e.X, e.Y)

            Me.mnuColumnIndex = hti.ColumnIndex
            Me.mnuRowIndex = hti.RowIndex

            If hti.RowIndex <> -1 AndAlso hti.ColumnIndex <> -1 Then
                If hti.ColumnIndex = 1 Then   'Club
                    If hti.Type = DataGridViewHitTestType.Cell Then
                        'Show ContextMenuStrip for the cell
                        Me.dgvTeachersClubChoices.ContextMenuStrip = Me.cmsTeacherClubs
                        'Fill the items (clubs) in ContextMenuStrip
                        Dim qClubs = From tc In tblClubs_.AsEnumerable
                                     Where tc("Enabled") And tc("Approved")
                                     Order By tc("Name")
                        ' Only enabled and approved clubs are offered, each name once, in name
                        ' order.
                        Dim qClubsName = (From tc In qClubs
                                                Select tc("Name")
                                                ).Distinct.ToList
                        ' The empty first item clears the club, because AddTeacherChoice finds no
                        ' ID for it and deletes the teacher's row.
                        Me.cmsTeacherClubs.Items.Add("")  'add an empty item
                        For Each q In qClubsName
                            Me.cmsTeacherClubs.Items.Add(q)
                        Next
                    Else
                        If hti.Type = DataGridViewHitTestType.RowHeader Then
                        Else
                            If hti.Type = DataGridViewHitTestType.ColumnHeader Then
                            End If
                        End If
                    End If
                End If
            End If
            Me.Cursor = Cursors.Default
        End If

        'Click on Supervisor
        '===================
        If e.Button = MouseButtons.Left Then
            'if Supervisor is clicked
            Dim hti As DataGridView.HitTestInfo = Me.dgvTeachersClubChoices.HitTest(e.X, e.Y)

            Me.mnuColumnIndex = hti.ColumnIndex
            Me.mnuRowIndex = hti.RowIndex
            If hti.ColumnIndex = 2 AndAlso hti.RowIndex <> -1 Then   'Supervisor is clicked
                ' Only teachers with a club get the flag written.
                If Me.dgvTeachersClubChoices("Όμιλος", Me.mnuRowIndex).Value <> "" Then
                    'TeacherName 
                    Dim TeacherName As String = Me.dgvTeachersClubChoices("Όνομα Καθηγητή", Me.mnuRowIndex).Value
                    ' MouseDown runs before the checkbox toggles, so the stored value is the
                    ' negation of what the cell still shows.
                    Dim Supervisor As Boolean = Not Me.dgvTeachersClubChoices("Υπεύθυνος", Me.mnuRowIndex).Value
                    ' A concatenated Boolean becomes the text True or False inside quotes.
                    ' Apostrophes in the name are doubled for the SQL literal.
                    Dim sqlQ As String = "UPDATE tblClubsTeachers SET Supervisor = '" & Supervisor & "' WHERE TeacherName = '" & Replace(TeacherName, "'", "''") & "'"
                    RunSqlAccessR(sqlQ, -10, 0)
                End If
            End If
        End If

    End Sub

    'handles the click event for the menu that is 
    'associated with the selected column header.
    Private Sub CmsTeacherClubs_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles cmsTeacherClubs.ItemClicked

        'When MenuItem is clicked/selected, formatter is invoked, so remove it here
        'to prevent Invalid Args!!!
        RemoveHandler Me.dgvTeachersClubChoices.CellValueChanged, AddressOf dgvTeachersClubChoices_CellValueChanged

        'save value to Db/fill table.
        AddTeacherChoice(e.ClickedItem.Text)

        'If clean is invoked, Should add again the handler
        AddHandler Me.dgvTeachersClubChoices.CellValueChanged, AddressOf dgvTeachersClubChoices_CellValueChanged
    End Sub

    Private Sub dgvTeachersClubChoices_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvTeachersClubChoices.CellValueChanged

        Me.mnuColumnIndex = e.ColumnIndex
        Me.mnuRowIndex = e.RowIndex

        'Get ClubName from the cell===================
        Dim ClubsName As String = Me.dgvTeachersClubChoices(Me.mnuColumnIndex, Me.mnuRowIndex).Value.ToString
        Dim ClubsID As Integer = 0
        ' A numeric cell value is treated as a club ID and swapped for that club's name. An ID
        ' with no match leaves the name empty, which AddTeacherChoice treats as clearing the club.
        If IsNumeric(Me.dgvTeachersClubChoices(Me.mnuColumnIndex, Me.mnuRowIndex).Value) Then
            ClubsID = Val(Me.dgvTeachersClubChoices(Me.mnuColumnIndex, Me.mnuRowIndex).Value)
            ClubsName = ""
        End If

        'if text was entered instead of selecting
        Dim qClubsName = From tc In tblClubs_.AsEnumerable
                         Where tc("tblClubsID") = ClubsID
                         Select tc("Name")
        If qClubsName.Count > 0 Then
            ClubsName = qClubsName(0)  'the first element of clubs
        End If
        'END ========================================

        'save value to Db/fill table
        RemoveHandler Me.dgvTeachersClubChoices.CellValueChanged, AddressOf dgvTeachersClubChoices_CellValueChanged
        ' The handler is detached around this call because AddTeacherChoice writes the club name
        ' back into the cell, which would raise CellValueChanged again.
        AddTeacherChoice(ClubsName)
        AddHandler Me.dgvTeachersClubChoices.CellValueChanged, AddressOf dgvTeachersClubChoices_CellValueChanged
    End Sub

    Private Sub AddTeacherChoice(ByVal e_ClickedItem_Text As String)   'ClickedItem.Text, i.e. club name

        'get ClubID
        'e_ClickedItem_Text: value of the cell clicked, i.e. Name of club
        '==============
        'Get ClubsID from ClubsName/e_ClickedItem_Text
        'But insert ClubsID as number, not string.!!!
        If Me.mnuColumnIndex <> 2 Then   'Supervisor
            ' This writes into the cell recorded by the last mouse-down or value change. The
            ' supervisor column keeps its checkbox value.
            Me.dgvTeachersClubChoices(Me.mnuColumnIndex, Me.mnuRowIndex).Value = e_ClickedItem_Text
        End If

        ' -1 remains when the club cell is empty or holds a name not in tblClubs_. That turns the
        ' change into a DELETE, or into no query at all for a teacher without a row.
        Dim ClubsID As Integer = -1   'false id
        Dim ClubsNameSelected As String = ""
        For Each c As DataGridViewColumn In Me.dgvTeachersClubChoices.Columns
            Select Case c.Name
                Case "Όμιλος"
                    ClubsNameSelected = Me.dgvTeachersClubChoices(c.Index, Me.mnuRowIndex).Value.ToString
                    ' If club names repeat, the first match supplies the ID.
                    Dim q = (From tc In tblClubs_
                            Where tc("Name") = ClubsNameSelected
                            Select tc("tblClubsID")).ElementAtOrDefault(0)
                    If Not IsNothing(q) Then
                        ClubsID = CInt(q)
                        'ClubsNameSelected: selected club
                        'e_ClickedItem_Text: clicked club
                    End If
            End Select
        Next

        'Set DeleteFlag when 'Empty' Club was selected to delete that entry from DB
        Dim DeleteFlag As Boolean = True
        If ClubsID <> -1 Then DeleteFlag = False

        Dim TeachersName As String = Me.dgvTeachersClubChoices("Όνομα Καθηγητή", Me.mnuRowIndex).Value
        Dim TeacherSupervisior As Boolean = Me.dgvTeachersClubChoices("Υπεύθυνος", Me.mnuRowIndex).Value
        'check if teacher exists at all, update, else insert new record
        Dim qTeachersExists = From tct In tblClubsTeachers_.AsEnumerable
                              Where tct("TeacherName") = TeachersName
                              Select tct
        ' Existence is checked against the in-memory tblClubsTeachers_, which is reloaded at the
        ' end of this method; without that reload a second change for the same teacher would
        ' choose INSERT or UPDATE from stale rows.
        Dim TeachersExists As Boolean = qTeachersExists.Count > 0

        Dim sqlQ As String = Nothing
        If TeachersExists Then  'UPDATE
            If DeleteFlag Then   'DELETE t from DB
                sqlQ = "DELETE FROM tblClubsTeachers WHERE TeacherName = '" & Replace(TeachersName, "'", "''") & "'"
            Else    'UPDATE
                'Make the query string 
                sqlQ = "UPDATE tblClubsTeachers SET ClubsID = " & ClubsID & ", Supervisor = '" & TeacherSupervisior & "' WHERE TeacherName = '" & Replace(TeachersName, "'", "''") & "'"
            End If
        Else    'INSERT new record
            If Not DeleteFlag Then
                sqlQ = "INSERT INTO tblClubsTeachers (TeacherName, ClubsID, Supervisor) VALUES ('" & Replace(TeachersName, "'", "''") & "', " & ClubsID & ", '" & TeacherSupervisior & "')"
            End If
        End If

        'RUN Query
        If Not IsNothing(sqlQ) Then RunSqlAccessR(sqlQ, -10, 0)

        'Update tblClubsTeachers_
        CopyTabletblClubsTeachers_()
    End Sub
#End Region

#Region "frmClubs.TreeView"
    Private Sub TreeViewFill()

        Me.Cursor = Cursors.WaitCursor

        Dim ClassesTable As DataTable
        Dim nodeCounter As Integer = 0
        Dim sqlQ As String

        'Students
        Me.tvStudents_Active.BeginUpdate()
        Me.tvStudents_Active.Nodes.Clear()

        Dim n As Integer = 0
        'Add all non-categorized students first
        '======================================
        sqlQ = "SELECT DISTINCT(Class) FROM Students WHERE AM<>" & AM_Kanenas & " AND LEN(AM)<=" & AM_Length
        ' Students with the AM_Kanenas number or an AM longer than AM_Length are left out.
        ClassesTable = RunSqlAccessR(sqlQ, -10, 0)

        n = 0
        ' Each pass places and removes every class of the first row's grade, the first row's own
        ' class included, so the loop ends.
        Do Until ClassesTable.Rows.Count = 0

            If n = 0 Then
                Me.tvStudents_Active.Nodes.Add("Όλοι οι Μαθητές")
            End If

            ' The grade is the first character of the class, e.g. class B2 is grade B.
            Dim [Class] As String = Strings.Left(ClassesTable.Rows(0)("Class"), 1)
            Me.tvStudents_Active.Nodes(nodeCounter).Nodes.Add("Τάξη " & [Class])
            'All classes found and 
            'Add them
            Dim dtClasses As DataTable = ClassesTable.Copy
            Dim qClasses = (From classes In dtClasses
                           Where Strings.Left(classes("Class"), 1) = [Class]
                           Select classes("Class"))

            Dim cn As Integer = 0
            For Each q As String In qClasses
                ' n is the index of the grade node added above, and cn is the index of the class
                ' node within it.
                Me.tvStudents_Active.Nodes(nodeCounter).Nodes(n).Nodes.Add(q)

                'Get all students, avoid dupes
                '=============================
                Dim adds() As DataRow = ClassesTable.Select("Class = '" & Replace(q, "'", "''") & "'")
                For Each add As DataRow In adds
                    ClassesTable.Rows.Remove(add)
                Next

                'Get students
                sqlQ = "SELECT Students.AM, LastName, FirstName FROM Students WHERE Class='" & Replace(q, "'", "''") & "' ORDER BY LastName, FirstName, Students.AM"
                Dim tableStudents As DataTable = RunSqlAccessR(sqlQ, -10, 0)

                'Send results to Treeview
                For Each rowStudent As DataRow In tableStudents.Rows  'Students
                    Dim StudentsName As String = rowStudent("AM") & " " & rowStudent("LastName") & " " & rowStudent("FirstName")
                    Me.tvStudents_Active.Nodes(nodeCounter).Nodes(n).Nodes(cn).Nodes.Add(StudentsName)
                Next
                cn += 1
            Next
            n += 1

        Loop
        'Add some non classified
        If n = 0 Then Me.tvStudents_Active.Nodes.Add("Όλοι οι Μαθητές")
        Me.tvStudents_Active.Nodes(nodeCounter).Nodes.Add("Αλφαβητικά")

        sqlQ = "SELECT Students.AM, LastName, FirstName, Class FROM Students WHERE AM<>'" & AM_Kanenas & "' AND len(AM)<=" & AM_Length & " ORDER BY LastName, FirstName, Students.AM"
        Dim StudentsWithNoClass As DataTable = RunSqlAccessR(sqlQ, -10, 0)
        For Each sNoClass As DataRow In StudentsWithNoClass.Rows
            ' This list holds every selected student, with the class appended in brackets.
            Dim StudentsName As String = sNoClass("AM") & " " & sNoClass("LastName") & " " & sNoClass("FirstName") & " (" & sNoClass("Class") & ")"
            Me.tvStudents_Active.Nodes(nodeCounter).Nodes(n).Nodes.Add(StudentsName)
        Next

        nodeCounter += 1
        Me.tvStudents_Active.EndUpdate()
        Me.Cursor = Cursors.Default
    End Sub

#End Region

End Class
