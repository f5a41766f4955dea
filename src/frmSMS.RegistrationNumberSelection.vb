' Ticks every non-root leaf node in a tree whose first space-separated word equals one of the
' semicolon-separated entries in txtAMs, and a double-click on a label unlocks that text box.
Imports System.Security.Cryptography
Imports System.Data.OleDb
Imports System.DirectoryServices

Partial Public Class frmSMS
    Inherits System.Windows.Forms.Form
    Private Sub SelectNodesBasedOnAM(ByVal n As TreeNode)
        Dim ams() As String
        If n.Nodes.Count > 0 Then
            For Each child As TreeNode In n.Nodes
                ' Children are visited first, so the whole subtree is handled for each node.
                SelectNodesBasedOnAM(child)
            Next
        End If
        ams = Split(txtAMs.Text, ";")
        For Each tam As String In ams
            tam = Trim(tam)
            Dim m() As String = Split(n.Text, " ")
            If tam.Length = m(0).Length Then
                ' For example, the entry " 123 " trims to "123" and matches a leaf node with the
                ' text "123 Smith".
                If tam = m(0) And n.Level > 0 AndAlso n.Nodes.Count = 0 Then
                    n.Checked = True
                    n.EnsureVisible()
                End If
            End If
        Next
    End Sub
    Private Sub lblEnableSentSMSBYAM_DoubleClick(sender As Object, e As EventArgs) Handles lblEnableSentSMSBYAM.DoubleClick
        lblEnableSentSMSBYAM.Visible = False
        txtAMs.Enabled = True
    End Sub
End Class
