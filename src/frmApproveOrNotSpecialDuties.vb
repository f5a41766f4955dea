''' <summary>
''' Shows the extra duties from tblExtraDuties in a grid where only the approval column can be
''' edited, saves the edits back, and deletes a duty on double-click. Load reads the table and sorts
''' it by approval, teacher, type and class. It copies the rows into a display table with Greek
''' headers, binds that table to the grid, and then hooks the change events so that any edit sets
''' is_Dirty and marks the title with "(*)". Save does nothing unless is_Dirty is set. It re-reads
''' the table, merges the grid's rows into it by DutyId, and runs one UPDATE per changed row.
''' Deleting goes straight to the database and does not pass through Save.
''' </summary>
Public Class frmApproveOrNotSpecialDuties
    'define DataTable
    Dim tblExtraDuties_ As DataTable

    Private is_Dirty As Boolean = False
    Private Sub AddDirtyEvent(ctrl As Control)
        ' Walks the control tree. The recursion below reaches controls nested inside panels or
        ' group boxes, not only the form's direct children.
        For Each c As Control In ctrl.Controls
            If TypeOf (c) Is TextBox Then
                Dim c1 As TextBox = c
                AddHandler c1.TextChanged, AddressOf Me.SetIsDirty
            End If
            If TypeOf (c) Is DataGridView Then
                Dim c1 As DataGridView = c
                AddHandler c1.CellValueChanged, AddressOf Me.SetIsDirty
            End If
            If TypeOf (c) Is ComboBox Then
                Dim c1 As ComboBox = c
                AddHandler c1.SelectedIndexChanged, AddressOf Me.SetIsDirty
            End If
            If c.Controls.Count > 0 Then Me.AddDirtyEvent(c)
        Next
    End Sub
    ''' <summary>
    ''' Shared handler for text, cell and selection changes. The Right check appends the marker only
    ''' once, so repeated edits do not stack "(*)(*)".
    ''' </summary>
    Private Sub SetIsDirty(sender As Object, e As EventArgs)
        is_Dirty = True
        'change Form Text by adding asterisc at the end
        If Microsoft.VisualBasic.Right(Me.Text, 3) <> "(*)" Then Me.Text = Me.Text & "(*)"
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub


    Private Sub frmApproveOrNotSpecialDuties_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim sql As String

        sql = "SELECT * FROM tblExtraDuties;"

        tblExtraDuties_ = RunSqlAccessR(sql)

        ' Only these five fields reach the grid. The sort order fixes the row order in which the
        ' grid shows them.
        Dim dutiesList = From tblExtraDuties In tblExtraDuties_ Order By tblExtraDuties("dtApproved"), tblExtraDuties("dtTeacherName"), tblExtraDuties("dtType"), tblExtraDuties("dtClass") Select DutyId = tblExtraDuties("DutyId"), dtTeacherName = tblExtraDuties("dtTeacherName"), dtType = tblExtraDuties("dtType"), dtClass = tblExtraDuties("dtClass"), dtApproved = tblExtraDuties("dtApproved")
        Dim distinctDuties = dutiesList.Distinct

        Dim dtDuties = New DataTable
        dtDuties.Columns.Add("DutyId", Type.GetType("System.Int32"))
        dtDuties.Columns.Add("Καθηγητής", Type.GetType("System.String"))
        dtDuties.Columns.Add("Επιπρόσθετο Καθήκον", Type.GetType("System.String"))
        dtDuties.Columns.Add("Τμήμα", Type.GetType("System.String"))
        dtDuties.Columns.Add("Εγκρίθηκε", Type.GetType("System.Boolean"))

        Dim duty_ As DataRow
        For Each distinctDuty In distinctDuties
            duty_ = dtDuties.NewRow
            duty_("DutyId") = distinctDuty.DutyId
            duty_("Καθηγητής") = distinctDuty.dtTeacherName
            ' SpDt is indexed by the stored dtType to get the display text. Save reverses this
            ' lookup by matching the text to find the key.
            duty_("Επιπρόσθετο Καθήκον") = SpDt(distinctDuty.dtType)
            duty_("Τμήμα") = distinctDuty.dtClass
            duty_("Εγκρίθηκε") = distinctDuty.dtApproved
            dtDuties.Rows.Add(duty_)
        Next

        If dtDuties.Rows.Count > 0 Then
            dgvDuties.DataSource = dtDuties
            dgvDuties.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            dgvDuties.AutoResizeColumns()
            dgvDuties.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            For Each c As DataGridViewColumn In dgvDuties.Columns
                c.ReadOnly = True
            Next
            ' Every column was made read-only just above, so this reopens the approval checkbox as
            ' the only editable cell.
            dgvDuties.Columns("Εγκρίθηκε").ReadOnly = False

            ' Hidden but kept, because Save matches rows on it and the delete statement uses it.
            dgvDuties.Columns("DutyId").Visible = False

        End If

        AddDirtyEvent(Me)
        Call SetSelect(Me)
    End Sub


    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Me.Cursor = Cursors.WaitCursor
        Dim sql As String

        If is_Dirty = True Then

            sql = "SELECT * FROM tblExtraDuties;"
            Dim tblExtraDuties As DataTable = RunSqlAccessR(sql)

            ' Without a key, Merge would append the grid's rows instead of matching them to
            ' existing rows by DutyId.
            tblExtraDuties.PrimaryKey = {tblExtraDuties.Columns("DutyId")}

            Dim row_() As DataRow = Nothing
            ' Grid columns that are missing from this table are added to its schema, so the
            ' Greek-named fields can be read from the merged rows below.
            tblExtraDuties.Merge(dgvDuties.DataSource)
            ' "DutyId>=0" keeps every non-negative id. ModifiedCurrent limits the loop to rows
            ' whose values the merge changed, sorted by teacher in descending order.
            row_ = tblExtraDuties.Select("DutyId>=0", "Καθηγητής DESC", DataViewRowState.ModifiedCurrent)

            Dim dutyIdx As Integer
            Dim isApproved As Boolean

            For Each row As DataRow In row_

                ' Stays -1 when no SpDt entry has text equal to the cell, and that -1 is then
                ' written as dtType.
                dutyIdx = -1
                For Each d In SpDt
                    If d.value = row("Επιπρόσθετο Καθήκον") Then
                        dutyIdx = d.key
                        Exit For
                    End If
                Next

                isApproved = False
                ' A null approval cell counts as not approved and is written as 0.
                If Not IsDBNull(row("Εγκρίθηκε")) Then
                    If row("Εγκρίθηκε") Then isApproved = True
                End If

                ' Single quotes are doubled so names such as O'Neil stay inside the string
                ' literal. Approval is stored as 1 or 0.
                sql = "UPDATE tblExtraDuties SET dtTeacherName = '" & row("Καθηγητής").ToString().Replace("'", "''") & "', dtType = '" & dutyIdx & "', dtClass = '" & row("Τμήμα").ToString().Replace("'", "''") & "', dtApproved = '" & If(isApproved, 1, 0) & "' WHERE DutyId=" & row("DutyId") & ";"
                RunSqlAccessR(sql)

            Next
            MsgBox("Οι αλλαγές αποθηκεύτηκαν με επιτυχία.", MsgBoxStyle.Information, "Αποθήκευση")

            ' Clears the flag so that the title marker and the state agree again before the window
            ' closes.
            is_Dirty = False
            'change Form Text by removing asterisc at the end
            If (Microsoft.VisualBasic.Right(Me.Text, 3) = "(*)") Then Me.Text = Microsoft.VisualBasic.Left(Me.Text, InStr(Me.Text, "(*)") - 1)

            ' Closed, not disposed: a modal window that disposes itself leaves the modal loop of
            ' the window that opened it running under Mono, so that window can no longer close.
            Me.Close()
        Else
            MsgBox("Δεν έχουν γίνει αλλαγές που να χρειάζονται αποθήκευση.", MsgBoxStyle.Information, "Αποθήκευση")
        End If
        ' Reached on both branches, so the wait cursor is reset even when nothing was saved.
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub dgvDuties_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvDuties.CellDoubleClick
        If MsgBox("Σίγουρα θέλετε να διαγράψετε το επιπρόσθετο καθήκον: " & vbCrLf &
                  "      " & dgvDuties.CurrentRow.Cells("Επιπρόσθετο Καθήκον").Value & vbCrLf &
                  If(dgvDuties.CurrentRow.Cells("Τμήμα").Value <> "", "για τα τμήματα: " & vbCrLf &
                  "      " & dgvDuties.CurrentRow.Cells("Τμήμα").Value & vbCrLf, "") &
                  "του καθηγητή: " & vbCrLf &
                  "      " & dgvDuties.CurrentRow.Cells("Καθηγητής").Value, vbYesNo + vbInformation, "Διαγραφή") = vbYes Then
            ' A double-click makes the clicked row current, so CurrentRow is the row that was
            ' clicked. The database row is deleted first and the grid row is removed afterwards.
            Dim sql As String = "DELETE FROM tblExtraDuties WHERE DutyId=" & dgvDuties.CurrentRow.Cells("DutyId").Value & ";"
            RunSqlAccessR(sql)
            dgvDuties.Rows.Remove(dgvDuties.CurrentRow)
        End If
    End Sub
End Class
