' On load, removes special-needs rows with no matching AM in Students, stops if the password check
' fails, and otherwise limits non-isBDSpecialNeeds users to the tpMyStudents tab with editing and
' settings controls hidden.
Partial Public Class frmStudentSpecialNeeds
    Inherits System.Windows.Forms.Form

    Private Sub frmStudentSpecialNeeds_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'this is an automatic code that deletes a record from table tblSpecialNeedsStudents that it's AM does not exist in Students table
        Dim sSQL As String = "DELETE FROM tblSpecialNeedsStudents WHERE AM NOT IN (SELECT AM FROM Students)"
        ' The purge runs before the password check, so it happens on every load, even when the
        ' user is rejected.
        RunSqlAccessR(sSQL, -10, 0)
        If Not IsPasswordVerified() Then
            Exit Sub
        End If
        If isBDSpecialNeeds() = False Then
            TabControl1.SelectedTab = tpMyStudents
            ' The pages are copied to a list first, since removing them from the live TabPages
            ' collection inside For Each would break the enumeration.
            For Each tp As TabPage In TabControl1.TabPages.Cast(Of TabPage).ToList()
                If tp.Name <> "tpMyStudents" Then
                    TabControl1.TabPages.Remove(tp)
                End If
            Next
            Me.btnDelete.Visible = False
            Me.btnEdit.Visible = False
            Me.cmdAdd.Visible = False
            Me.Label1.Visible = False
            Me.lblTotal.Visible = False
            Me.mnuSettings.Visible = False
            Me.mnuAdd.Visible = False
            Me.mnuPrint_AxiologisiMathiti_Mh_Exetazomena.Visible = False
        End If
    End Sub

End Class
