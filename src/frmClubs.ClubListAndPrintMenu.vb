' Builds the print menus and runs the club-settings tab, and it refreshes the data behind the
' student and teacher allocation tabs when they are shown. Clubs that are both enabled and
' approved, and each distinct student class, become dropdown items. Their click handlers pass the
' item's text and a mode string to PrintClubCatalogues or PrintStudentCatalogues. The clubs tab
' copies tblClubs_ into a fresh grid table, and each settings control writes its value straight to
' tblClubs for the grid's current row ID. The shared state is tblClubs_, Students_ and
' ForcePrintClubCatalogue, and the class-menu handlers set that flag before every print call.
Partial Public Class frmClubs
    Inherits System.Windows.Forms.Form

#Region "Tab Print Catalogues"

    ''' <summary>
    ''' Refreshes tblClubs_ first so the menus follow the latest copy of the table. Each club and
    ''' each class gets two separate ToolStripMenuItem objects, because one item can sit in only one
    ''' DropDownItems collection at a time.
    ''' </summary>
    Private Sub AddClubsMenu()  'εμφανίζονται σε όλες τις καρτέλες
        Call CopyTabletblClubs_()

        ' Keeps only rows whose Enabled and Approved values are both true, sorts them by Name and
        ' yields just the name, so a disabled or unapproved club never reaches the print menus.
        Dim q = tblClubs_.AsEnumerable _
                .Where(Function(tc) tc.Item("Enabled") And tc.Item("Approved")) _
                .OrderBy(Function(tc) tc.Item("Name")) _
                .Select(Function(tc) tc.Item("Name"))

        ' The same club name goes into both the Presence and the Telephones dropdowns. The
        ' handlers read the club back from the clicked item's Text, so the text must stay exactly
        ' the club name.
        For Each ClubName In q
            Dim Items As New ToolStripMenuItem() With {
            .Text = ClubName
        }
            AddHandler Items.Click, AddressOf MsPrint_Students_Clubs_Presence_Item_Clicked
            Me.msPrint_Students_Clubs_Presence.DropDownItems.Add(Items)

            ' A new item is created rather than reusing the first, which already belongs to the
            ' Presence dropdown.
            Items = New ToolStripMenuItem() With {
            .Text = ClubName
        }
            AddHandler Items.Click, AddressOf MsPrint_Students_Clubs_Telephones_Item_Clicked
            Me.msPrint_Students_Clubs_Telephones.DropDownItems.Add(Items)
        Next

        ' Takes classes from students with a non-empty Class and an AM no longer than AM_Length.
        ' Distinct after OrderBy keeps the sorted order, so classes "B1", "A2", "A2" give the
        ' items "A2", "B1".
        Dim l = Students_.AsEnumerable _
                .Where(Function(st) st.Item("Class") <> "" And st.Item("AM").ToString.Length <= AM_Length) _
                .OrderBy(Function(st) st.Item("Class")) _
                .Select(Function(st) st.Item("Class")) _
                .Distinct

        ' Both class menus list the same classes. Their handlers differ only in the value they set
        ' on ForcePrintClubCatalogue before printing.
        For Each ClassName In l
            Dim Items As New ToolStripMenuItem() With {
            .Text = ClassName
        }
            AddHandler Items.Click, AddressOf MsPrint_Students_Class_ChoseClub_Item_Clicked
            Me.msPrint_Students_Class_ChoseClub.DropDownItems.Add(Items)

            Items = New ToolStripMenuItem() With {
            .Text = ClassName
        }
            AddHandler Items.Click, AddressOf MsPrint_Students_Class_ChoseClub_Item_Clicked2
            Me.msPrint_Students_Class_ChoseClub2.DropDownItems.Add(Items)
        Next
    End Sub

    ''' <summary>
    ''' Passes the mode string "Pesence" exactly as it is spelled, together with the clicked club
    ''' name. The wait cursor is restored only once PrintClubCatalogues returns.
    ''' </summary>
    Private Sub MsPrint_Students_Clubs_Presence_Item_Clicked(sender As Object, e As EventArgs)
        Me.Cursor = Cursors.WaitCursor
        PrintClubCatalogues("Pesence", sender.text)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MsPrint_Students_Clubs_Telephones_Item_Clicked(sender As Object, e As EventArgs)
        Me.Cursor = Cursors.WaitCursor
        PrintClubCatalogues("Catalogue", sender.text)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The "_All" modes pass an empty club name instead of a clicked item's text.
    ''' </summary>
    Private Sub MsPrint_Students_Clubs_Presence_All_Click(sender As Object, e As EventArgs) Handles msPrint_Students_Clubs_Presence_All.Click
        Me.Cursor = Cursors.WaitCursor
        PrintClubCatalogues("Pesence_All", "")
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MsPrint_Students_Clubs_Telephones_All_Click(sender As Object, e As EventArgs) Handles msPrint_Students_Clubs_Telephones_All.Click
        Me.Cursor = Cursors.WaitCursor
        PrintClubCatalogues("Catalogue_All", "")
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sets the shared flag to False first. The ChoseClub2 handlers set it to True, and that is the
    ''' only difference between the two class menus.
    ''' </summary>
    Private Sub MsPrint_Students_Class_ChoseClub_Item_Clicked(sender As Object, e As EventArgs)
        Me.Cursor = Cursors.WaitCursor
        ForcePrintClubCatalogue = False
        PrintStudentCatalogues("Choose", sender.text)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MsPrint_Students_Class_ChoseClub_All_Click(sender As Object, e As EventArgs) Handles msPrint_Students_Class_ChoseClub_All.Click
        Me.Cursor = Cursors.WaitCursor
        ForcePrintClubCatalogue = False
        PrintStudentCatalogues("Choose_All", "")
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MsPrint_Students_Class_ChoseClub_Item_Clicked2(sender As Object, e As EventArgs)
        Me.Cursor = Cursors.WaitCursor
        ForcePrintClubCatalogue = True
        PrintStudentCatalogues("Choose", sender.text)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MsPrint_Students_Class_ChoseClub2_All_Click(sender As Object, e As EventArgs) Handles msPrint_Students_Class_ChoseClub2_All.Click
        Me.Cursor = Cursors.WaitCursor
        ForcePrintClubCatalogue = True
        PrintStudentCatalogues("Choose_All", "")
        Me.Cursor = Cursors.Default
    End Sub

#End Region

#Region "Tab Clubs"
    ''' <summary>
    ''' Reloads the clubs grid only while TabPage3 is visible. Other methods call this handler with
    ''' Nothing arguments, so their reloads also happen only when this tab is showing.
    ''' </summary>
    Private Sub TabPage3_VisibleChanged(sender As Object, e As EventArgs) Handles TabPage3.VisibleChanged
        If TabPage3.Visible Then
            Call LoadExistingClubs()
        End If
    End Sub

    ''' <summary>
    ''' Copies every club, sorted by name, into a new DataTable. The name column is titled "Όνομα
    ''' Ομίλου" and is the only column left visible, while the other columns stay available to the
    ''' settings code by name.
    ''' </summary>
    Private Sub LoadExistingClubs()
        Call CopyTabletblClubs_()

        Dim q = tblClubs_.AsEnumerable _
                .OrderBy(Function(cl) cl.Item("Name")) _
                .Select(Function(cl) New With {
                .tblClubsID = cl.Item("tblClubsID"),
                .Name = cl.Item("Name"),
                .Descr = cl.Item("Descr"),
                .MaxSt = cl.Item("MaxSt"),
                .Enabled = cl.Item("Enabled"),
                .Visible = cl.Item("Visible"),
                .Locked = cl.Item("Locked"),
                .Approved = cl.Item("Approved"),
                .ClubRoom = cl.Item("ClubRoom")})

        Dim dt As New DataTable
        dt.Columns.Add("tblClubsID", Type.GetType("System.Int32"))
        dt.Columns.Add("Όνομα Ομίλου", Type.GetType("System.String"))
        dt.Columns.Add("Descr", Type.GetType("System.String"))
        dt.Columns.Add("MaxSt", Type.GetType("System.Int32"))
        dt.Columns.Add("Enabled", Type.GetType("System.Boolean"))
        dt.Columns.Add("Visible", Type.GetType("System.Boolean"))
        dt.Columns.Add("Locked", Type.GetType("System.Boolean"))
        dt.Columns.Add("Approved", Type.GetType("System.Boolean"))
        dt.Columns.Add("ClubRoom", Type.GetType("System.String"))

        For Each cl In q
            Dim dr As DataRow = dt.NewRow
            dr("tblClubsID") = cl.tblClubsID
            dr("Όνομα Ομίλου") = cl.Name
            dr("Descr") = cl.Descr
            dr("MaxSt") = cl.MaxSt
            dr("Enabled") = cl.Enabled
            dr("Visible") = cl.Visible
            dr("Locked") = cl.Locked
            dr("Approved") = cl.Approved
            dr("ClubRoom") = cl.ClubRoom
            dt.Rows.Add(dr)
        Next

        ' SelectionChanged is detached while the DataSource is replaced, so the rebinding does not
        ' run SelectOtherClubSettings for each selection change. It is then called once, after the
        ' columns are hidden.
        RemoveHandler Me.dgvClubNames.SelectionChanged, AddressOf DgvClubNames_SelectionChanged
        Me.dgvClubNames.DataSource = dt
        AddHandler Me.dgvClubNames.SelectionChanged, AddressOf DgvClubNames_SelectionChanged

        Me.dgvClubNames.Columns("tblClubsID").Visible = False
        Me.dgvClubNames.Columns("Descr").Visible = False
        Me.dgvClubNames.Columns("MaxSt").Visible = False
        Me.dgvClubNames.Columns("Enabled").Visible = False
        Me.dgvClubNames.Columns("Visible").Visible = False
        Me.dgvClubNames.Columns("Locked").Visible = False
        Me.dgvClubNames.Columns("Approved").Visible = False
        Me.dgvClubNames.Columns("ClubRoom").Visible = False
        Call SelectOtherClubSettings()
    End Sub

    ''' <summary>
    ''' Reloads the grid and reselects the club that was current. If the current row is the new row
    ''' or has no ID yet, it falls back to the tblClubsID argument when that is 0 or more; the
    ''' default of -2 means no fallback. For example, UpdateChanges(5) while on the new row reloads
    ''' and selects club 5. When there is no current row at all, nothing happens.
    ''' </summary>
    Private Sub UpdateChanges(Optional tblClubsID As Integer = -2)
        Dim ID As Integer
        If IsNothing(dgvClubNames.CurrentRow) = False Then
            If dgvClubNames.CurrentRow.IsNewRow = False And IsDBNull(dgvClubNames.CurrentRow.Cells("tblClubsID").Value) = False Then
                ID = dgvClubNames.CurrentRow.Cells("tblClubsID").Value
                Call TabPage3_VisibleChanged(Nothing, Nothing)
                For Each row As DataGridViewRow In dgvClubNames.Rows
                    ' Selects the name cell of the first row with the matching ID and stops the
                    ' search there.
                    If row.Cells("tblClubsID").Value = ID Then
                        dgvClubNames.ClearSelection()
                        row.Cells("Όνομα Ομίλου").Selected = True
                        Exit For
                    End If
                Next
            Else
                If tblClubsID >= 0 Then
                    ID = tblClubsID
                    Call TabPage3_VisibleChanged(Nothing, Nothing)
                    For Each row As DataGridViewRow In dgvClubNames.Rows
                        If row.Cells("tblClubsID").Value = ID Then
                            dgvClubNames.ClearSelection()
                            row.Cells("Όνομα Ομίλου").Selected = True
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes every club and then reseeds the SQL Server identity with DBCC CHECKIDENT, so new
    ''' clubs are numbered from the start again. The grid is reloaded afterwards.
    ''' </summary>
    Private Sub CmdDeleteAll_Click(sender As Object, e As EventArgs) Handles cmdDeleteAll.Click
        Dim sql = "DELETE FROM tblClubs"
        RunSqlAccessR(sql)
        sql = "DBCC CHECKIDENT(tblClubs, RESEED, 0);"
        RunSqlAccessR(sql)
        Call TabPage3_VisibleChanged(Nothing, Nothing)
    End Sub

    Private Sub CmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click
        Call DeleteClub()
    End Sub

    Private Sub DgvClubNames_SelectionChanged(sender As Object, e As EventArgs) Handles dgvClubNames.SelectionChanged
        Call SelectOtherClubSettings()
    End Sub

    ''' <summary>
    ''' Runs on every text change, so each keystroke issues one UPDATE for the current row's club.
    ''' ID stays -1 only when there is no current row, and then a message is shown instead.
    ''' </summary>
    Private Sub TxtDescr_TextChanged(sender As Object, e As EventArgs) Handles txtDescr.TextChanged
        Dim sql As String
        Dim ID As Integer = -1
        If IsNothing(dgvClubNames.CurrentRow) = False Then
            ID = dgvClubNames.CurrentRow.Cells("tblClubsID").Value
        End If

        If ID = -1 Then
            MsgBox("Δεν έχετε επιλέξει όμιλο", Title:="Ακύρωση")
        Else
            ' Single quotes are doubled so the text stays one SQL literal, so "Tom's" is sent as
            ' 'Tom''s'.
            sql = "Update tblClubs SET Descr = '" & txtDescr.Text.Replace("'", "''") & "' WHERE tblClubsID=" & ID
            RunSqlAccessR(sql)
        End If
    End Sub

    Private Sub TxtMaxSt_TextChanged(sender As Object, e As EventArgs) Handles txtMaxSt.TextChanged
        Dim sql As String
        Dim ID As Integer = -1
        If IsNothing(dgvClubNames.CurrentRow) = False Then
            ID = dgvClubNames.CurrentRow.Cells("tblClubsID").Value
        End If

        If ID = -1 Then
            MsgBox("Δεν έχετε επιλέξει όμιλο", Title:="Ακύρωση")
        Else
            ' Val reads only the leading number of the text, so "12a" stores 12 and an empty box
            ' stores 0.
            sql = "Update tblClubs SET MaxSt = " & Val(txtMaxSt.Text) & " WHERE tblClubsID=" & ID
            RunSqlAccessR(sql)
        End If
    End Sub

    Private Sub ChkEnabled_CheckedChanged(sender As Object, e As EventArgs) Handles chkEnabled.CheckedChanged
        Dim sql As String
        Dim ID As Integer = -1
        If IsNothing(dgvClubNames.CurrentRow) = False Then
            ID = dgvClubNames.CurrentRow.Cells("tblClubsID").Value
        End If

        If ID = -1 Then
            MsgBox("Δεν έχετε επιλέξει όμιλο", Title:="Ακύρωση")
        Else
            ' The checkbox state is written as 1 or 0. The Visible, Locked and Approved handlers
            ' below follow the same pattern for their own columns.
            sql = "Update tblClubs SET Enabled = " & If(chkEnabled.Checked, 1, 0) & " WHERE tblClubsID=" & ID
            RunSqlAccessR(sql)
        End If
    End Sub

    Private Sub ChkVisible_CheckedChanged(sender As Object, e As EventArgs) Handles chkVisible.CheckedChanged
        Dim sql As String
        Dim ID As Integer = -1
        If IsNothing(dgvClubNames.CurrentRow) = False Then
            ID = dgvClubNames.CurrentRow.Cells("tblClubsID").Value
        End If

        If ID = -1 Then
            MsgBox("Δεν έχετε επιλέξει όμιλο", Title:="Ακύρωση")
        Else
            sql = "Update tblClubs SET Visible = " & If(chkVisible.Checked, 1, 0) & " WHERE tblClubsID=" & ID
            RunSqlAccessR(sql)
        End If
    End Sub

    Private Sub ChkLocked_CheckedChanged(sender As Object, e As EventArgs) Handles chkLocked.CheckedChanged
        Dim sql As String
        Dim ID As Integer = -1
        If IsNothing(dgvClubNames.CurrentRow) = False Then
            ID = dgvClubNames.CurrentRow.Cells("tblClubsID").Value
        End If

        If ID = -1 Then
            MsgBox("Δεν έχετε επιλέξει όμιλο", Title:="Ακύρωση")
        Else
            sql = "Update tblClubs SET Locked = " & If(chkLocked.Checked, 1, 0) & " WHERE tblClubsID=" & ID
            RunSqlAccessR(sql)
        End If
    End Sub

    Private Sub ChkApproved_CheckedChanged(sender As Object, e As EventArgs) Handles chkApproved.CheckedChanged
        Dim sql As String
        Dim ID As Integer = -1
        If IsNothing(dgvClubNames.CurrentRow) = False Then
            ID = dgvClubNames.CurrentRow.Cells("tblClubsID").Value
        End If

        If ID = -1 Then
            MsgBox("Δεν έχετε επιλέξει όμιλο", Title:="Ακύρωση")
        Else
            sql = "Update tblClubs SET Approved = " & If(chkApproved.Checked, 1, 0) & " WHERE tblClubsID=" & ID
            RunSqlAccessR(sql)
        End If
    End Sub

#End Region 'Clubs

#Region "Tab Students Club Allocation"
    ''' <summary>
    ''' Points tvStudents_Active at tvStudents and fills the tree only when it has no nodes, so
    ''' later visits keep the existing nodes. The nodes are expanded on every visit.
    ''' </summary>
    Private Sub TabPage2_VisibleChanged(sender As Object, e As EventArgs) Handles TabPage2.VisibleChanged
        If TabPage2.Visible = True Then
            Call CopyTabletblClubs_()
            tvStudents_Active = tvStudents
            If tvStudents.Nodes.Count = 0 Then
                TreeViewFill()
            End If
            Call ExpandNodes()
        End If
    End Sub

#End Region 'Students Club Allocation

#Region "Tab Teachers Club Allocation"
    ''' <summary>
    ''' Refreshes the teachers' club copy before the grid that is built from it.
    ''' </summary>
    Private Sub TabPage6_VisibleChanged(sender As Object, e As EventArgs) Handles TabPage6.VisibleChanged
        If TabPage6.Visible = True Then
            Call CopyTabletblClubsTeachers_()
            Call LoaddgvTeacherClubs()
        End If
    End Sub

#End Region 'teacher clubs

End Class
