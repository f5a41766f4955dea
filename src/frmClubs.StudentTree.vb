' Keeps the check boxes of the tvStudents_Active student tree consistent and reads the checked
' students back as codes, taking each code as a node's text up to its first space.
' TvStudents_AfterCheck pushes a check down to child nodes, mirrors it onto every other leaf with
' the same code, and then settles each ancestor. CountRecurrence tracks how deeply these
' AfterCheck calls are nested, so only the outermost call reloads the club-choices grid and
' restores the cursor. CheckOnLoad ticks students from a list of codes. CountStudents, ExpandNodes
' and GetCheckedAMs read the resulting checks back.
Partial Public Class frmClubs
    Inherits Form

    Private Sub TvStudents_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles tvStudents.AfterCheck

        'Sub-routine for Student Selection - Active
        If CountRecurrence = 0 Then
            Me.Cursor = Cursors.WaitCursor
        End If

        ' Setting Checked on other nodes below raises AfterCheck again and re-enters this method,
        ' so the counter rises with each nested call and is lowered at the end.
        CountRecurrence += 1

        If e.Node.Text = "Όλοι οι Μαθητές" Then 'check-off also "Όλοι οι Μαθητές -> Αλφαβητικά
            For Each ChildNode As TreeNode In e.Node.Nodes
                If ChildNode.Text = "Αλφαβητικά" Then
                    RemoveHandler tvStudents_Active.AfterCheck, AddressOf TvStudents_AfterCheck
                    ' The handler is detached from tvStudents_Active.AfterCheck only for this
                    ' assignment, so this child is set without a nested call.
                    ChildNode.Checked = e.Node.Checked
                    AddHandler tvStudents_Active.AfterCheck, AddressOf TvStudents_AfterCheck
                End If
            Next
        End If

        If e.Node.Nodes.Count > 0 Then
            For Each ChildNode As TreeNode In e.Node.Nodes
                ChildNode.Checked = e.Node.Checked
            Next
        Else
            Dim MNode As TreeNode = e.Node
            Dim MSeach As String
            Dim MFound As String

            ' The code is the text before the first space, e.g. "1234 Name" gives "1234". Text
            ' without a space makes InStr return 0, and Left with -1 throws.
            MSeach = Microsoft.VisualBasic.Left(MNode.Text, InStr(MNode.Text, " ") - 1)

            ' A leaf at depth two has no great-grandparent, so it is mirrored onto depth-three
            ' nodes. A deeper leaf is mirrored onto childless depth-two nodes. Both searches run
            ' only under the first root, and a leaf at depth zero or one throws here.
            If IsNothing(MNode.Parent.Parent.Parent) = True Then 'Εάν όλοι οι μαθητές ανήκον στο ίδιο ΑΜ

                For Each ChildNode As TreeNode In tvStudents_Active.Nodes(0).Nodes
                    For Each ChildNode2 As TreeNode In ChildNode.Nodes
                        For Each ChildNode3 As TreeNode In ChildNode2.Nodes
                            MFound = Microsoft.VisualBasic.Left(ChildNode3.Text, InStr(ChildNode3.Text, " ") - 1)

                            If MSeach = MFound Then
                                ' Nodes already in the target state are skipped, so only real
                                ' changes start nested calls.
                                If ChildNode3.Checked <> MNode.Checked Then
                                    ChildNode3.Checked = MNode.Checked
                                End If
                            End If
                        Next
                    Next
                Next
            Else
                For Each ChildNode As TreeNode In tvStudents_Active.Nodes(0).Nodes
                    For Each ChildNode2 As TreeNode In ChildNode.Nodes
                        If ChildNode2.Nodes.Count = 0 Then

                            MFound = Microsoft.VisualBasic.Left(ChildNode2.Text, InStr(ChildNode2.Text, " ") - 1) 'Select the found item

                            If MSeach = MFound Then 'If found then
                                If ChildNode2.Checked <> MNode.Checked Then
                                    ChildNode2.Checked = MNode.Checked  'Check the item for all students having the same text
                                End If
                            End If
                        End If
                    Next
                Next
            End If
        End If

        'Checking
        Dim Node As TreeNode = e.Node

        ' Walks up the tree. An unchecked node unchecks its parent, and a parent whose children
        ' are all checked becomes checked. For example, unchecking one of three students unchecks
        ' the class and every node above it. The handler is detached for each parent change so the
        ' change does not cascade back down.
        Do Until IsNothing(Node.Parent) = True

            If Node.Checked = False Then
                RemoveHandler tvStudents_Active.AfterCheck, AddressOf TvStudents_AfterCheck
                Node.Parent.Checked = False
                AddHandler tvStudents_Active.AfterCheck, AddressOf TvStudents_AfterCheck
            End If

            Dim found As Boolean = True
            For Each Node2 As TreeNode In Node.Parent.Nodes
                found = found And Node2.Checked
            Next

            If found = True Then
                RemoveHandler tvStudents_Active.AfterCheck, AddressOf TvStudents_AfterCheck
                Node.Parent.Checked = True
                AddHandler tvStudents_Active.AfterCheck, AddressOf TvStudents_AfterCheck
            End If

            Node = Node.Parent
        Loop

        CountRecurrence -= 1

        ' Only the outermost call reaches zero, so the grid reloads once per user click.
        If CountRecurrence = 0 Then 'to avoid stakvoverflow exception
            LoaddgvStudentClubChoices()
            Me.Cursor = Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' Counts the checked depth-three nodes under the first root. The function has no return type,
    ''' so it returns an Object holding an Integer.
    ''' </summary>
    Private Function CountStudents()
        Dim Students As Integer = 0

        tvStudents_Active.Nodes(0).Expand()

        For Each nodeAM As TreeNode In tvStudents_Active.Nodes(0).Nodes
            For Each nodeClass As TreeNode In nodeAM.Nodes
                For Each nodeStudent As TreeNode In nodeClass.Nodes
                    If nodeStudent.Checked = True Then
                        Students += 1
                    End If
                Next
            Next
        Next

        Return Students
    End Function

    ''' <summary>
    ''' Expands every ancestor of each checked student, and does nothing on an empty tree.
    ''' </summary>
    Private Sub ExpandNodes()

        If tvStudents_Active.Nodes.Count > 0 Then
            tvStudents_Active.Nodes(0).Expand()

            For Each nodeAM As TreeNode In tvStudents_Active.Nodes(0).Nodes
                For Each nodeClass As TreeNode In nodeAM.Nodes
                    For Each nodeStudent As TreeNode In nodeClass.Nodes
                        If nodeStudent.Checked = True Then

                            Dim tmp As TreeNode = nodeStudent

                            Do Until IsNothing(tmp.Parent) = True
                                tmp.Parent.Expand()
                                tmp = tmp.Parent
                            Loop
                        End If
                    Next
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Checks each depth-three node, under every root, whose code appears in AMs. Each assignment
    ''' can start the propagation in TvStudents_AfterCheck. A Nothing array makes Contains throw.
    ''' </summary>
    Private Sub CheckOnLoad(AMs() As String)
        For Each nodeRoot As TreeNode In tvStudents_Active.Nodes
            For Each nodeAM As TreeNode In nodeRoot.Nodes
                For Each nodeClass As TreeNode In nodeAM.Nodes
                    For Each nodeStudent As TreeNode In nodeClass.Nodes
                        If AMs.Contains(Microsoft.VisualBasic.Left(nodeStudent.Text, InStr(nodeStudent.Text, " ") - 1)) = True Then
                            nodeStudent.Checked = True
                        End If
                    Next
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Collects the distinct codes of checked depth-three nodes. It returns Nothing when none are
    ''' checked, and an array otherwise.
    ''' </summary>
    Private Function GetCheckedAMs()
        Dim AM_Array() As String = Nothing

        For Each nodeAM As TreeNode In tvStudents_Active.Nodes
            For Each nodeClass As TreeNode In nodeAM.Nodes
                For Each nodeStudent As TreeNode In nodeClass.Nodes
                    For Each nodeStudentAM As TreeNode In nodeStudent.Nodes
                        If nodeStudentAM.Checked = True Then
                            If IsNothing(AM_Array) Then
                                ReDim AM_Array(0)
                                AM_Array(0) = Microsoft.VisualBasic.Left(nodeStudentAM.Text, InStr(nodeStudentAM.Text, " ") - 1)
                            ElseIf AM_Array.Contains(Microsoft.VisualBasic.Left(nodeStudentAM.Text, InStr(nodeStudentAM.Text, " ") - 1)) = False Then
                                ' Grows the array by one slot. A length of 1 becomes 2, and the
                                ' new code goes to index 1.
                                ReDim Preserve AM_Array(AM_Array.Length)
                                AM_Array(AM_Array.Length - 1) = Microsoft.VisualBasic.Left(nodeStudentAM.Text, InStr(nodeStudentAM.Text, " ") - 1)
                            End If
                        End If
                    Next
                Next
            Next
        Next

        Return AM_Array
    End Function
End Class
