' Ticks matching leaf nodes of a tree through a recursive search, and enlarges the student picture
' while the pointer moves over it.
Partial Public Class frmStudentAbsenceDetails
    Inherits System.Windows.Forms.Form

    Private Function CheckNode(ByVal nodes As System.Windows.Forms.TreeNodeCollection, ByVal NodeToCheckText As String, Optional ByVal FoundNode As Boolean = False) As Boolean
        For Each node As System.Windows.Forms.TreeNode In nodes
            ' Only leaves below the root level are ticked, and every match is ticked, not just the
            ' first.
            If (node.Text = NodeToCheckText) AndAlso (node.Level > 0) AndAlso (node.Nodes.Count = 0) Then
                node.Checked = True
                node.EnsureVisible()
                FoundNode = True
            End If
            ' The flag is passed down and OR-ed back, so one match anywhere makes the result True.
            If CheckNode(node.Nodes, NodeToCheckText, FoundNode) Then FoundNode = True
        Next
        Return FoundNode
    End Function

    Private Sub pbStudentImage_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles pbStudentImage.MouseMove
        pbStudentImage.Width = 300
        pbStudentImage.Height = 400
    End Sub

    Private Sub pbStudentImage_MouseLeave(sender As System.Object, e As System.EventArgs) Handles pbStudentImage.MouseLeave
        ' Undoes the hover enlargement until the next mouse move.
        pbStudentImage.Width = 60
        pbStudentImage.Height = 80
    End Sub

End Class
