' Builds a grid of the students whose AM values are checked, showing their three club choices and
' their assigned club by name, and offers a right-click menu of club names over the choice and
' club columns. LoaddgvStudentClubChoices left-joins Students_ with tblClubsStudents_ on
' StudentID, turns each stored club ID into a name through tblClubs_, and binds the resulting
' DataTable to the grid. The mouse handler records the hit cell in mnuColumnIndex and mnuRowIndex
' and fills cmsClubs. The item-click handler passes the chosen text to AddChoice with
' CellValueChanged detached.
Partial Public Class frmClubs
    Inherits System.Windows.Forms.Form

    Private Sub LoaddgvStudentClubChoices()
        ' When GetCheckedAMs returns Nothing, the grid is bound to an empty table with no columns.
        Dim CheckedAMs() As String = GetCheckedAMs()
        Dim dtChoices As New DataTable 'create and fill datatable
        If Not IsNothing(CheckedAMs) Then
            CopyTabletblClubsStudents_()
            ' Group Join with DefaultIfEmpty makes a left join, so a student with no
            ' tblClubsStudents_ row still appears once with g Nothing and every choice as an empty
            ' string. A student with two matching rows appears twice.
            Dim AMsChoices = From st In Students_ Where CheckedAMs.Contains(st("AM").ToString)
                             Group Join cs In tblClubsStudents_
                             On st("StudentID") Equals cs("StudentID")
                             Into Group
                             From g In Group.DefaultIfEmpty()
                             Order By st("Class"), st("LastName"), st("FirstName"), st("AM")
                             Select AM = st("AM"), LastName = st("LastName"), FirstName = st("FirstName"), [Class] = st("Class"),
                                 Choice1 = If(g Is Nothing, "", g("Choice1")), Choice2 = If(g Is Nothing, "", g("Choice2")),
                                 Choice3 = If(g Is Nothing, "", g("Choice3")), club = If(g Is Nothing, "", g("club"))

            ' Column order matters: the first four are made read-only below, and the context menu
            ' only opens on columns with an index above 3.
            dtChoices.Columns.Add("AM", GetType(Integer))
            dtChoices.Columns.Add("Επώνυμο", GetType(String))
            dtChoices.Columns.Add("Όνομα", GetType(String))
            dtChoices.Columns.Add("Τμήμα", GetType(String))
            dtChoices.Columns.Add("Επιλογή 1", GetType(String))
            dtChoices.Columns.Add("Επιλογή 2", GetType(String))
            dtChoices.Columns.Add("Επιλογή 3", GetType(String))
            dtChoices.Columns.Add("Όμιλος", GetType(String))

            For Each AMsChoice In AMsChoices
                Dim dr = dtChoices.NewRow
                dr("AM") = AMsChoice.AM
                dr("Επώνυμο") = AMsChoice.LastName
                dr("Όνομα") = AMsChoice.FirstName
                dr("Τμήμα") = AMsChoice.Class
                ' An empty string from an unmatched student gives Val 0, so the cell stays blank.
                ' For example, a Choice1 of "5" looks up tblClubsID 5 and writes the first
                ' matching Name, or blank if no club has that ID.
                If Not IsDBNull(AMsChoice.Choice1) AndAlso Val(AMsChoice.Choice1) <> 0 Then
                    Dim Choice1 = From tc In tblClubs_ Where tc("tblClubsID") = Val(AMsChoice.Choice1) Select tc("Name")
                    If Choice1.Count > 0 Then dr("Επιλογή 1") = Choice1(0) Else dr("Επιλογή 1") = ""
                Else
                    dr("Επιλογή 1") = ""
                End If
                If Not IsDBNull(AMsChoice.Choice2) AndAlso Val(AMsChoice.Choice2) <> 0 Then
                    Dim Choice2 = From tc In tblClubs_ Where tc("tblClubsID") = Val(AMsChoice.Choice2) Select tc("Name")
                    If Choice2.Count > 0 Then dr("Επιλογή 2") = Choice2(0) Else dr("Επιλογή 2") = ""
                Else
                    dr("Επιλογή 2") = ""
                End If
                If Not IsDBNull(AMsChoice.Choice3) AndAlso Val(AMsChoice.Choice3) <> 0 Then
                    Dim Choice3 = From tc In tblClubs_ Where tc("tblClubsID") = Val(AMsChoice.Choice3) Select tc("Name")
                    If Choice3.Count > 0 Then dr("Επιλογή 3") = Choice3(0) Else dr("Επιλογή 3") = ""
                Else
                    dr("Επιλογή 3") = ""
                End If
                If Not IsDBNull(AMsChoice.club) AndAlso Val(AMsChoice.club) <> 0 Then
                    Dim club = From tc In tblClubs_ Where tc("tblClubsID") = Val(AMsChoice.club) Select tc("Name")
                    If club.Count > 0 Then dr("Όμιλος") = club(0) Else dr("Όμιλος") = ""
                Else
                    dr("Όμιλος") = ""
                End If
                dtChoices.Rows.Add(dr)
            Next
        End If
        dgvStudentClubChoices.DataSource = dtChoices
        ' Only AM, surname, first name and class are locked, so the three choices and the club
        ' stay editable.
        For i = 0 To dgvStudentClubChoices.ColumnCount - 1
            If i < 4 Then
                dgvStudentClubChoices.Columns(i).ReadOnly = True
            End If
        Next
    End Sub

    Private Sub DgvStudentClubChoices_MouseDown(sender As Object, e As MouseEventArgs) Handles dgvStudentClubChoices.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Me.Cursor = Cursors.WaitCursor
            ' The menu is rebuilt on every right-click, so a click outside the ranges below leaves
            ' cmsClubs empty.
            cmsClubs.Items.Clear()
            Dim HTI As DataGridView.HitTestInfo = dgvStudentClubChoices.HitTest(e.X, e.Y)
            ' A hit outside any row or column gives -1 here.
            mnuColumnIndex = HTI.ColumnIndex
            mnuRowIndex = HTI.RowIndex
            ' Only data cells in column 4 or later get the menu, which covers the three choices
            ' and the club.
            If (HTI.RowIndex <> -1 AndAlso HTI.ColumnIndex <> -1 AndAlso HTI.ColumnIndex > 3) Then
                If HTI.Type = DataGridViewHitTestType.Cell Then
                    dgvStudentClubChoices.ContextMenuStrip = cmsClubs
                    ' The menu lists the distinct names of clubs with both Enabled and Approved
                    ' set, sorted by name.
                    Dim tblClubClass = (From tc In tblClubs_ Where tc("Enabled") And tc("Approved") Order By tc("Name") Select tc("Name")).Distinct.ToList
                    ' This blank first item passes an empty string to AddChoice when it is
                    ' clicked.
                    cmsClubs.Items.Add("")
                    For Each ClubClass In tblClubClass
                        cmsClubs.Items.Add(ClubClass)
                    Next
                End If
            End If
            ' The header of a choice or club column, where RowIndex is -1, gets the same menu.
            If HTI.RowIndex = -1 And HTI.ColumnIndex >= 4 Then
                dgvStudentClubChoices.ContextMenuStrip = cmsClubs
                Dim tblClubClass = (From tc In tblClubs_ Where tc("Enabled") And tc("Approved") Order By tc("Name") Select tc("Name")).Distinct.ToList
                cmsClubs.Items.Add("")
                For Each ClubClass In tblClubClass
                    cmsClubs.Items.Add(ClubClass)
                Next
            End If
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub CmsClubs_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles cmsClubs.ItemClicked
        ' With the handler detached, the cell changes made by AddChoice do not run
        ' dgvStudentClubChoices_CellValueChanged. The handler is attached again afterwards.
        RemoveHandler dgvStudentClubChoices.CellValueChanged, AddressOf Me.dgvStudentClubChoices_CellValueChanged
        AddChoice(e.ClickedItem.Text)
        AddHandler dgvStudentClubChoices.CellValueChanged, AddressOf Me.dgvStudentClubChoices_CellValueChanged
    End Sub
End Class
