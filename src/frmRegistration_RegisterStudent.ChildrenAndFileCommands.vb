' Code-behind for the student registration form that keeps dependent controls in step with the
' user's answers. Radio buttons enable their related box or grid, and those grids get their
' columns the first time they are enabled. The children count fills the married-children list with
' 0 to N-1 and sizes the child-details grid; the married count then trims it to N minus married
' minus one rows. The File menu commands work through the shared _StudentID, where -1 means no
' student, before calling LoadStudent or SaveChanges.
Partial Public Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form


    Private Sub RbRefYes_CheckedChanged(sender As Object, e As EventArgs) Handles rbRefYes.CheckedChanged
        gbRefugee.Enabled = rbRefYes.Checked
    End Sub

    Private Sub RbStudentWorks_Yes_CheckedChanged(sender As Object, e As EventArgs) Handles rbStudentWorks_Yes.CheckedChanged
        txtStudentWorks.Enabled = rbStudentWorks_Yes.Checked
    End Sub

    Private Sub RbPrivateLessonsInfo_Yes_CheckedChanged(sender As Object, e As EventArgs) Handles rbPrivateLessonsInfo_Yes.CheckedChanged

        dgvPrivateLessonsInfo.Enabled = rbPrivateLessonsInfo_Yes.Checked
        ' Columns are added only on the first enable, so toggling the option again keeps the rows
        ' already typed.
        If dgvPrivateLessonsInfo.Columns.Count = 0 Then
            dgvPrivateLessonsInfo.Columns.Add("Lesson", "Μάθημα")
            dgvPrivateLessonsInfo.Columns.Add("Purpose", "Σκοπός")
        End If
        If dgvPrivateLessonsInfo.Rows.Count > 0 Then
            ' The widths split the grid width less 50 in a 3:5 ratio; a 450-wide grid gives k =
            ' 400, so 150 for Lesson and 250 for Purpose.
            Dim k As Integer = dgvPrivateLessonsInfo.Width - 50
            Dim ColumnWidth As Double = 0.375 * k
            Dim ColumnWidth1 As Double = 0.625 * k
            dgvPrivateLessonsInfo.Columns.Item("Lesson").Width = ColumnWidth
            dgvPrivateLessonsInfo.Columns.Item("Purpose").Width = ColumnWidth1
        End If
    End Sub

    Private Sub RbRoomMates_No_CheckedChanged(sender As Object, e As EventArgs) Handles rbRoomMates_No.CheckedChanged
        ' The grid is enabled by the "No" button, not a "Yes" one.
        dgvRoomMates.Enabled = rbRoomMates_No.Checked
        If dgvRoomMates.Columns.Count = 0 Then
            dgvRoomMates.Columns.Add("FullName", "Όνομα Συγκάτοικου")
        End If
        If dgvRoomMates.Rows.Count > 0 Then
            Dim k As Integer = dgvRoomMates.Width - 50
            Dim ColumnWidth As Integer = k
            dgvRoomMates.Columns.Item("FullName").Width = ColumnWidth
        End If

    End Sub

    Private Sub CmbNoOfChildren_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbNoOfChildren.SelectedIndexChanged
        RemoveInvalidCharacters(Me)
        ' The handler is detached while the married list is cleared and refilled, so setting
        ' SelectedIndex to 0 does not resize the grid from half-built values.
        RemoveHandler cmbNoOfMarriedChildren.SelectedIndexChanged, AddressOf CmbNoOfMarriedChildren_SelectedIndexChanged
        cmbNoOfMarriedChildren.Enabled = True
        Dim i As Integer
        Dim PreviousValuetxtNoOfMarriedChildren As Integer
        If cmbNoOfMarriedChildren.Text <> "" Then
            PreviousValuetxtNoOfMarriedChildren = cmbNoOfMarriedChildren.Text
        Else
            PreviousValuetxtNoOfMarriedChildren = 0
        End If
        cmbNoOfMarriedChildren.Items.Clear()
        cmbNoOfMarriedChildren.Text = ""
        ' An empty children count is treated as 1, which offers only 0 married children and adds
        ' no child rows.
        If cmbNoOfChildren.Text = "" Then
            cmbNoOfChildren.Text = 1
        End If
        For i = 0 To cmbNoOfChildren.Text - 1
            cmbNoOfMarriedChildren.Items.Add(i)
        Next
        cmbNoOfMarriedChildren.SelectedIndex = 0
        If dgvChildDetails.Columns.Count = 0 Then
            dgvChildDetails.Columns.Add("ChildName", "Όνομα Παιδιού")
            dgvChildDetails.Columns.Add("BirthYear", "Έτος Γέννησης")
            dgvChildDetails.Columns.Add("Occupation", "Ασχολία")
            SetdgvChildDetailsColumnsWidth()
        End If
        ' Both branches aim at N-1 rows. An empty grid with N = 4 gets rows for i = 2 to 4, so 3
        ' rows. If N then drops to 2, the rows at indices 2 and 1 are removed, leaving 1.
        If dgvChildDetails.Rows.Count = 0 Then
            For i = 2 To cmbNoOfChildren.Text
                dgvChildDetails.Rows.Add()
            Next
        Else
            For i = dgvChildDetails.Rows.Count - 1 To cmbNoOfChildren.Text - 1 Step -1
                dgvChildDetails.Rows.RemoveAt(i)
            Next
            For i = dgvChildDetails.Rows.Count + 1 To cmbNoOfChildren.Text - 1
                dgvChildDetails.Rows.Add()
            Next
        End If
        If dgvChildDetails.Rows.Count > 0 Then
            SetdgvChildDetailsColumnsWidth()
        End If
        AddHandler cmbNoOfMarriedChildren.SelectedIndexChanged, AddressOf CmbNoOfMarriedChildren_SelectedIndexChanged
        ' The earlier married count is put back only if it is non-zero and still below the new
        ' children count. This happens after the handler is attached again.
        If PreviousValuetxtNoOfMarriedChildren <> 0 Then
            If PreviousValuetxtNoOfMarriedChildren < cmbNoOfChildren.Text Then
                cmbNoOfMarriedChildren.Text = PreviousValuetxtNoOfMarriedChildren
            End If
        End If
    End Sub


    Private Sub CmbNoOfMarriedChildren_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbNoOfMarriedChildren.SelectedIndexChanged
        RemoveInvalidCharacters(Me)
        Dim i As Integer
        ' The target row count is children minus married minus one. With 4 children and 1 married
        ' the target is 2, so a 3-row grid loses index 2. A 1-row grid gains one row, from the
        ' loop i = 2 to 2.
        If dgvChildDetails.Rows.Count > cmbNoOfChildren.Text - cmbNoOfMarriedChildren.Text - 1 Then
            For i = dgvChildDetails.Rows.Count - 1 To cmbNoOfChildren.Text - cmbNoOfMarriedChildren.Text - 1 Step -1
                dgvChildDetails.Rows.RemoveAt(i)
            Next
        Else
            For i = dgvChildDetails.Rows.Count + 1 To cmbNoOfChildren.Text - cmbNoOfMarriedChildren.Text - 1
                dgvChildDetails.Rows.Add()
            Next
        End If
    End Sub


    Private Sub SetdgvChildDetailsColumnsWidth()
        ' The three fractions add up to 1. With a 450-wide grid, k = 400 gives widths of 150, 75
        ' and 175.
        Dim k As Integer = dgvChildDetails.Width - 50
        Dim ColumnWidth As Double = 0.375 * k
        Dim ColumnWidth1 As Double = 0.1875 * k
        Dim ColumnWidth2 As Double = 0.4375 * k
        dgvChildDetails.Columns.Item("ChildName").Width = ColumnWidth
        dgvChildDetails.Columns.Item("BirthYear").Width = ColumnWidth1
        dgvChildDetails.Columns.Item("Occupation").Width = ColumnWidth2
    End Sub

    Private Sub CbFatherMotherNo_CheckedChanged(sender As Object, e As EventArgs) Handles cbFather.CheckedChanged, cbMother.CheckedChanged, cbNoSMS.CheckedChanged

        ' "No SMS" excludes father and mother. Unchecking the other boxes fires this handler
        ' again, but an unchecked box changes nothing, so it does not loop.
        Select Case sender.Name
            Case "cbFather"
                If cbFather.Checked = True Then
                    cbNoSMS.Checked = False
                End If
            Case "cbMother"
                If cbMother.Checked = True Then
                    cbNoSMS.Checked = False
                End If
            Case "cbNoSMS"
                If cbNoSMS.Checked = True Then
                    cbMother.Checked = False
                    cbFather.Checked = False
                End If
        End Select
    End Sub

    Private Sub MnuFileNew_Click(sender As Object, e As EventArgs) Handles mnuFileNew.Click
        FileNew()
    End Sub


    Private Sub FileNew()

        Me.Cursor = Cursors.WaitCursor
        ' -1 is the ID that FileOpen treats as no student selected.
        _StudentID = -1
        Me.Cursor = Cursors.Default
        LoadStudent()
    End Sub

    Private Sub MnuFile_Open_Click(sender As Object, e As EventArgs) Handles mnuFile_Open.Click
        FileOpen()
    End Sub

    Private Sub FileOpen()
        Me.Cursor = Cursors.WaitCursor
        Dim OpenForm As New frmRegistration_OpenStudent
        ' The dialog starts with the current ID. Nothing is reloaded if it returns -1 or the same
        ' ID.
        Dim PreviousStudentID As Integer = _StudentID
        OpenForm._StudentID = _StudentID
        OpenForm.ShowDialog()
        _StudentID = OpenForm._StudentID
        OpenForm.Dispose()
        Me.Cursor = Cursors.Default
        If _StudentID <> -1 Then
            If _StudentID <> PreviousStudentID Then
                ' The chosen ID is held in a local because MnuFileNew_Click resets _StudentID to
                ' -1 and loads the empty form first.
                Dim StudentID As Integer = _StudentID
                MnuFileNew_Click(Nothing, Nothing)
                _StudentID = StudentID
                LoadStudent()
            End If
        End If

    End Sub

    Private Sub MnuFile_Save_Click(sender As Object, e As EventArgs) Handles mnuFile_Save.Click
        FileSave()
    End Sub

    Private Sub FileSave()
        ' Saving goes straight to SaveChanges with no checks of its own here.
        SaveChanges()
    End Sub

End Class
