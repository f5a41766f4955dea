' Lets the user pick exam supervisors from a checkable teacher tree and prints their supervision
' programme for a date range. TreeViewTeachersFill rebuilds the tree whenever the tab is shown,
' the grouping radio buttons change or the "only with data" box is toggled. TvTeachers_AfterCheck
' keeps parent and child check states in step, and CountTeachers feeds the selection label. On
' print, GetSelectedTeachers keeps only the checked teachers who supervise between the two date
' pickers. PrintTeacherSup then resets the shared page counters and either prints or previews.
Imports System.Drawing.Printing


Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

#Region "TabPage 10"

    Private Sub TabPage10_VisibleChanged(sender As Object, e As EventArgs) Handles TabPage10.VisibleChanged
        If TabPage10.Visible = True Then
            Me.Cursor = Cursors.WaitCursor
            If TabPage10.Visible = True Then
                Me.Cursor = Cursors.WaitCursor
                ' With no grouping chosen yet, checking the alphabetical button fires its
                ' CheckedChanged handler, which fills the tree; otherwise the tree is refilled
                ' here directly.
                If rbTeachersAlpha.Checked = False And rbTeachersSpe.Checked = False Then
                    rbTeachersAlpha.Checked = True
                Else
                    TreeViewTeachersFill()
                    SetTeachersCountMessage()
                End If

                Me.Cursor = Cursors.Default
            End If

            dtpPrintTeacherProgramTo.Value = SelectLastExamProgramDate()

            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub TreeViewTeachersFill()
        Dim AccessSQL As String
        Dim Teachers As DataTable
        Dim SpeIndex As Integer = 0
        Dim TeacherIndex As Integer

        tvTeachers.BeginUpdate()
        tvTeachers.Nodes.Clear()
        TeacherIndex = 0

        Dim sOrderBy As String = ""
        Dim sJoin4Data As String = ""
        Dim sJoin4Data2 As String = ""
        ' ORDER BY is appended after the second SELECT, so it sorts the whole UNION result.
        If rbTeachersAlpha.Checked = True Then sOrderBy = "ORDER BY FullName" Else sOrderBy = "ORDER BY userSpecialty"
        ' The extra joins keep only teachers named as Supervisor in student or extra-room records,
        ' and UNION merges the two sets without duplicates.
        If chkOnlyHaveData.Checked = True Then
            sJoin4Data = "JOIN tblExams_Students ON Teachers.FullName=tblExams_Students.Supervisor"
            sJoin4Data2 = "JOIN tblExams_ExtraRooms ON Teachers.FullName=tblExams_ExtraRooms.Supervisor "
        End If

        AccessSQL =
                "SELECT DISTINCT FullName, userSpecialty " &
                "FROM Teachers JOIN tblUsers ON Teachers.PMP=tblUsers.userPMP " & sJoin4Data &
                " UNION " &
                "SELECT DISTINCT FullName, userSpecialty " &
                "FROM Teachers JOIN tblUsers ON Teachers.PMP=tblUsers.userPMP " & sJoin4Data2 &
                sOrderBy
        ' The loop below consumes this table, removing handled rows until it is empty; the first
        ' pass adds the single root node, so SpeIndex stays 0.
        Teachers = RunSqlAccessR(AccessSQL, -10, 0)

        TeacherIndex = 0
        While Teachers.Rows.Count > 0
            If TeacherIndex = 0 Then tvTeachers.Nodes.Add("Όλοι οι Καθηγητές")
            If rbTeachersAlpha.Checked = True Then
                ' A teacher with several specialties returns one row per specialty, so all rows
                ' for the name are removed and the teacher gets one leaf.
                Dim sTeacher As String = Teachers.Rows(0).Item("FullName")
                tvTeachers.Nodes(SpeIndex).Nodes.Add(sTeacher)
                ' Single quotes are doubled so names containing an apostrophe stay valid in the
                ' DataTable filter expression.
                For Each row As DataRow In Teachers.Select("FullName = '" & sTeacher.Replace("'", "''") & "'")
                    Teachers.Rows.Remove(row)
                Next
                TeacherIndex += 1
            Else
                ' The first remaining row sets the next specialty group; its teachers are gathered
                ' sorted by name, whatever the outer sort order.
                Dim sSpe As String = Teachers.Rows(0).Item("userSpecialty")
                Dim qTeachers = (From sq In Teachers
                                 Order By sq("FullName")
                                 Where sq("userSpecialty") = sSpe
                                 Select sq("FullName"))
                If qTeachers.Count > 0 Then
                    ' TeacherIndex counts the specialty nodes added so far, so Nodes(TeacherIndex)
                    ' is the node just added here.
                    tvTeachers.Nodes(SpeIndex).Nodes.Add(sSpe)
                    For Each sTeacher As String In qTeachers
                        tvTeachers.Nodes(SpeIndex).Nodes(TeacherIndex).Nodes.Add(sTeacher)
                        Dim MyTeachersToBeDeleted() As DataRow = Teachers.Select("FullName = '" & sTeacher.Replace("'", "''") & "' AND userSpecialty= '" & sSpe.Replace("'", "''") & "'")
                        For Each row As DataRow In MyTeachersToBeDeleted
                            Teachers.Rows.Remove(row)
                        Next
                    Next
                    TeacherIndex += 1
                End If
            End If
        End While

        tvTeachers.EndUpdate()
    End Sub

    Private Sub TvTeachers_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles tvTeachers.AfterCheck
        Me.Cursor = Cursors.WaitCursor
        'Did I check all nodes ?????
        If e.Node.Nodes.Count > 0 Then ' Not end node
            ' Setting each child's Checked raises AfterCheck again for that child, so a check
            ' cascades down through every level.
            For Each nd As TreeNode In e.Node.Nodes
                nd.Checked = e.Node.Checked
            Next
        End If
        'Did I check last node ?????
        Dim bChecked As Boolean
        Dim oNode As TreeNode = e.Node
        While IsNothing(oNode.Parent) = False
            If oNode.Checked = False Then
                ' The handler is detached while the parent changes, so that change does not
                ' cascade back down and overwrite the siblings' states.
                RemoveHandler tvTeachers.AfterCheck, AddressOf TvTeachers_AfterCheck
                oNode.Parent.Checked = False
                AddHandler tvTeachers.AfterCheck, AddressOf TvTeachers_AfterCheck
            End If
            ' The parent is checked only when every sibling is checked; e.g. 3 of 3 checked ticks
            ' it, while 2 of 3 leaves it as set above.
            bChecked = True
            For Each nd As TreeNode In oNode.Parent.Nodes
                bChecked = bChecked And nd.Checked
            Next
            If bChecked = True Then
                RemoveHandler tvTeachers.AfterCheck, AddressOf TvTeachers_AfterCheck
                oNode.Parent.Checked = True
                AddHandler tvTeachers.AfterCheck, AddressOf TvTeachers_AfterCheck
            End If
            ' Walking up repeats the test at each level, so a teacher change can update both its
            ' specialty node and the root.
            oNode = oNode.Parent
        End While

        SetTeachersCountMessage()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub SetTeachersCountMessage()
        Dim nCount As Integer = CountTeachers()
        If nCount = 0 Then
            lblTeachersSelected.Text = "Δεν έχετε επιλέξει κανένα καθηγητή"
        ElseIf nCount = 1 Then
            lblTeachersSelected.Text = "Έχετε επιλέξει " & nCount & " καθηγητή"
        Else
            lblTeachersSelected.Text = "Έχετε επιλέξει " & nCount & " καθηγητές"
        End If
    End Sub

    ''' <summary>
    ''' Counts checked teacher leaves under the root. In specialty mode a group with 3 teachers, 2
    ''' checked, adds 2, and the group node itself is ignored. In alphabetical mode each root child
    ''' is a teacher leaf.
    ''' </summary>
    Private Function CountTeachers()
        Dim lCount As Integer = 0
        If tvTeachers.Nodes.Count > 0 Then
            ' Expanding the root is a side effect of counting, so the tree is shown open after
            ' every refill or check.
            tvTeachers.Nodes(0).Expand()
            For Each nSpeNode As TreeNode In tvTeachers.Nodes(0).Nodes
                If nSpeNode.Nodes.Count > 0 Then
                    For Each nTeacherNode As TreeNode In nSpeNode.Nodes
                        If nTeacherNode.Checked = True Then lCount += 1
                    Next
                Else
                    If nSpeNode.Checked = True Then lCount += 1
                End If
            Next
        End If
        Return lCount
    End Function

    Private Sub RbTeachersAlpha_CheckedChanged(sender As Object, e As EventArgs) Handles rbTeachersAlpha.CheckedChanged
        ' CheckedChanged fires on both the button losing and the one gaining the check, so only
        ' the gaining one refills the tree.
        If rbTeachersAlpha.Checked = True Then
            Me.Cursor = Cursors.WaitCursor
            TreeViewTeachersFill()
            SetTeachersCountMessage()
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub RbTeachersSpe_CheckedChanged(sender As Object, e As EventArgs) Handles rbTeachersSpe.CheckedChanged
        If rbTeachersSpe.Checked = True Then
            Me.Cursor = Cursors.WaitCursor
            TreeViewTeachersFill()
            SetTeachersCountMessage()
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Function GetSelectedTeachers()
        Dim Supervisors As DataTable

        Dim AccessSQL As String
        ' The dates are embedded as yyyy/MM/dd text and compared inclusively at both ends.
        ' Supervisors from student rows and from extra rooms are combined, and blank supervisors
        ' are excluded.
        AccessSQL =
            "SELECT DISTINCT Supervisor
  FROM tblExams_Students
  JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject
  JOIN tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject
  WHere Supervisor<>'' AND ExamDate>='" & dtpPrintTeacherProgramFrom.Value.ToString("yyyy/MM/dd") & "' AND ExamDate<='" & dtpPrintTeacherProgramTo.Value.ToString("yyyy/MM/dd") & "'
  UNION
  SELECT Supervisor
      
  FROM tblExams_ExtraRooms
  JOIN tblExams_TimeTable ON tblExams_TimeTable.ExamsSubject=tblExams_ExtraRooms.ExamsSubject
  WHere Supervisor<>'' AND tblExams_TimeTable.ExamDate>='" & dtpPrintTeacherProgramFrom.Value.ToString("yyyy/MM/dd") & "' AND tblExams_TimeTable.ExamDate<='" & dtpPrintTeacherProgramTo.Value.ToString("yyyy/MM/dd") & "'"

        Supervisors = RunSqlAccessR(AccessSQL, -10, 0)

        ' Δημιουργία λίστας όλων των επιτηρητών απο όλα τα προγράμματα 
        Dim AllCollectedSups() As String = Nothing
        ' The array grows by one slot per row and stays Nothing when the query returns no rows.
        If Supervisors.Rows.Count > 0 Then
            For Each eRow As DataRow In Supervisors.Rows
                If IsNothing(AllCollectedSups) = True Then
                    ReDim AllCollectedSups(0)
                Else
                    ReDim Preserve AllCollectedSups(AllCollectedSups.Length)
                End If
                AllCollectedSups(AllCollectedSups.Length - 1) = eRow.Item("Supervisor")
            Next
        End If

        Dim MySelectedTeachers() As String = Nothing

        If tvTeachers.Nodes.Count > 0 Then
            For Each SpeNode As TreeNode In tvTeachers.Nodes(0).Nodes
                If SpeNode.Nodes.Count > 0 Then ' node is not final
                    For Each TeacherNode As TreeNode In SpeNode.Nodes
                        ' A checked teacher is kept only if the name exactly matches a supervisor
                        ' in the date range; unchecked or non-supervising teachers are skipped.
                        If TeacherNode.Checked = True AndAlso IsNothing(AllCollectedSups) = False AndAlso AllCollectedSups.Contains(TeacherNode.Text) Then ' σύμωνα με τα προγράμματα φαίνεται ότι αυτός ο καθηγητής θα επιτηρεί
                            If IsNothing(MySelectedTeachers) = True Then
                                ReDim MySelectedTeachers(0)
                            Else
                                ReDim Preserve MySelectedTeachers(MySelectedTeachers.Length)
                            End If
                            MySelectedTeachers(MySelectedTeachers.Length - 1) = TeacherNode.Text
                        End If
                    Next
                Else
                    ' Root children without children are teacher leaves from alphabetical mode.
                    If SpeNode.Checked = True AndAlso IsNothing(AllCollectedSups) = False AndAlso AllCollectedSups.Contains(SpeNode.Text) Then
                        If IsNothing(MySelectedTeachers) = True Then
                            ReDim MySelectedTeachers(0)
                        Else
                            ReDim Preserve MySelectedTeachers(MySelectedTeachers.Length)
                        End If
                        MySelectedTeachers(MySelectedTeachers.Length - 1) = SpeNode.Text
                    End If
                End If
            Next
        End If

        ' Returns Nothing when no checked teacher supervises in the range, which the print button
        ' treats as nothing to print.
        Return MySelectedTeachers
    End Function

    Private Sub ChkOnlyHaveData_CheckedChanged(sender As Object, e As EventArgs) Handles chkOnlyHaveData.CheckedChanged
        If rbTeachersAlpha.Checked = True Then
            ' The radio handlers ignore their arguments, so calling the one for the current
            ' grouping just refills the tree with the new filter.
            RbTeachersAlpha_CheckedChanged(Nothing, Nothing)
        Else
            RbTeachersSpe_CheckedChanged(Nothing, Nothing)
        End If
    End Sub

    Private Sub CmdPrintTeacherProgram_Click(sender As Object, e As EventArgs) Handles cmdPrintTeacherProgram.Click

        Dim MySelectedTeachers() As String = Nothing
        MySelectedTeachers = GetSelectedTeachers()

        ' Nothing covers both no teacher checked and checked teachers without supervision between
        ' the two dates.
        If IsNothing(MySelectedTeachers) = True Then
            MessageBox.Show("Δεν έχετε επιλέξει κανένα καθηγητή ή οι στους καθηγητές που έχετε επιλέξει δεν έχει οριστεί επιτήρηση.", "Ακύρωση Εκτύπωσης",
                            MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Else
            PrintTeacherSup()
        End If

    End Sub

    Public Sub PrintTeacherSup()
        ' These counters are shared with the page handler across PrintPage calls, so they must
        ' start from zero before a new document.
        PageNo = 1
        LastRec = 0
        LastRec2 = 0
        Dim pd As New PrintDocument
        AddHandler pd.PrintPage, AddressOf PrintDocumentTeacherSup_PrintPage
        ' Also reset at the start of each rendering, so printing from the preview starts again at
        ' the first selected teacher.
        AddHandler pd.BeginPrint, Sub(s, ev)
                                      LastRec = 0
                                      LastRec2 = 0
                                  End Sub
        Dim dlg As New PrintDialog
        Dim result As DialogResult

        pd.DefaultPageSettings.Landscape = True
        ' A4 is used only if the printer lists it; otherwise the printer's default paper size
        ' stays.
        For x As Integer = 0 To pd.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If pd.DefaultPageSettings.PrinterSettings.PaperSizes.Item(x).Kind = PaperKind.A4 Then
                pd.DefaultPageSettings.PaperSize = pd.DefaultPageSettings.PrinterSettings.PaperSizes.Item(x)
                Exit For
            End If
        Next
        ' Margins are in hundredths of an inch, so 54 is 0.54 inch at the sides.
        pd.DefaultPageSettings.Margins.Left = 54
        pd.DefaultPageSettings.Margins.Right = 54
        pd.DefaultPageSettings.Margins.Top = 50
        pd.DefaultPageSettings.Margins.Bottom = 40

        dlg.Document = pd
        result = dlg.ShowDialog()
        'If the result is OK then print the document.
        If result = DialogResult.OK Then
            pd.Print()
        Else
            Dim oPD As New PrintPreviewDialog
            oPD.Document = pd
            oPD.ShowDialog()
            oPD.Dispose()
        End If
        dlg.Dispose()
        pd.Dispose()
    End Sub

#End Region

End Class
