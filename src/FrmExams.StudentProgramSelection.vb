' Builds a checkbox tree of students and prints the exam program of the ones the user checks. When
' TabPage9 becomes visible, TreeViewFill rebuilds the tree, the count label is refreshed and the
' end date is set to the latest exam date. The tree has one root: under it are one node per class
' letter, each holding class nodes with their students, and a final "Αλφαβητικά" node listing
' every student once more, sorted by name. Every student node's text begins with the AM followed
' by a space, and the AfterCheck, counting and selection code read the AM back from that prefix.
Imports System.Drawing.Printing

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the tree from scratch inside BeginUpdate/EndUpdate so that the control redraws only
    ''' once.
    ''' </summary>
    Private Sub TreeViewFill()

        Dim strSQL As String
        Dim dtClasses, dtNewTable As DataTable
        Dim TopRoot, FirstRoot As Integer
        Dim DCount As Integer
        Dim strName As String

        TopRoot = 0
        tvStudents.BeginUpdate()
        tvStudents.Nodes.Clear()

        FirstRoot = 0
        ' This query returns the distinct classes. It is used only to create the letter and class
        ' nodes; the students are loaded per class further down.
        strSQL = "SELECT DISTINCT(Class) FROM Students WHERE AM<>" & AM_Kanenas & " AND LEN(AM)<=" & AM_Length & ""
        dtClasses = RunSqlAccessR(strSQL, -10, 0)
        FirstRoot = 0
        ' Each pass takes the first remaining class, groups every class that shares its first
        ' letter, and removes those classes from dtClasses, so the loop ends once all classes are
        ' placed. For example, the classes A1, A2 and B1 produce "Τάξη A" holding A1 and A2, and
        ' then "Τάξη B" holding B1.
        Do While dtClasses.Rows.Count > 0    'GET THE LETTER OF THE FIRST CLASS
            If FirstRoot = 0 Then tvStudents.Nodes.Add("Όλοι οι Μαθητές")
            ' FirstRoot is the index of the letter node being added, and DCount is the index of
            ' the class node under it.
            Dim strClassesLetter As String = Microsoft.VisualBasic.Left(dtClasses.Rows(0).Item("Class"), 1)
            tvStudents.Nodes(TopRoot).Nodes.Add("Τάξη " & strClassesLetter)
            dtNewTable = dtClasses.Copy
            ' This queries a copy of the table because the loop below removes rows from dtClasses
            ' while By_Class is still being enumerated.
            Dim ClassesOfLetter = From classes In dtNewTable Where classes("Class").ToString.StartsWith(strClassesLetter)
            Dim By_Class = From classes In ClassesOfLetter Select classes("Class")
            DCount = 0
            For Each child As String In By_Class
                tvStudents.Nodes(TopRoot).Nodes(FirstRoot).Nodes.Add(child)
                Dim row() As DataRow
                ' These removals are what make dtClasses shrink until the Do While condition
                ' fails.
                row = dtClasses.Select("Class = '" & child.Replace("'", "''") & "'")
                For Each r As DataRow In row
                    dtClasses.Rows.Remove(r)
                Next

                strSQL = "SELECT Students.AM, LastName, FirstName FROM Students WHERE Class='" & child.Replace("'", "''") & "' AND AM<>'" & AM_Kanenas & "' AND len(AM)<=" & AM_Length & " ORDER BY LastName, FirstName, Students.AM"
                Dim dtStudents As DataTable = RunSqlAccessR(strSQL, -10, 0)
                For Each row2 As DataRow In dtStudents.Rows
                    strName = row2("AM") & " " & row2("LastName") & " " & row2("FirstName")
                    ' The node text is "AM LastName FirstName". The AM prefix before the first
                    ' space is what the rest of the file parses.
                    tvStudents.Nodes(TopRoot).Nodes(FirstRoot).Nodes(DCount).Nodes.Add(strName)
                Next
                DCount = DCount + 1
            Next
            FirstRoot = FirstRoot + 1
        Loop

        ' With no classes, the loop never created the root, so it is added here to give
        ' "Αλφαβητικά" a parent.
        If FirstRoot = 0 Then tvStudents.Nodes.Add("Όλοι οι Μαθητές")
        ' After the loop, FirstRoot equals the number of letter nodes, which is exactly the index
        ' of this new node. With the letters A and B, for example, it lands at index 2.
        tvStudents.Nodes(TopRoot).Nodes.Add("Αλφαβητικά")

        strSQL = "SELECT Students.AM, LastName, FirstName, Class FROM Students WHERE AM<>'" & AM_Kanenas & "' AND len(AM)<=" & AM_Length & " ORDER BY LastName, FirstName, Students.AM"
        Dim dtStudents2 As DataTable = RunSqlAccessR(strSQL, -10, 0)
        Dim strName2 As String
        For Each row3 As DataRow In dtStudents2.Rows
            ' The class is appended in parentheses, because this list mixes all classes.
            strName2 = row3("AM") & " " & row3("LastName") & " " & row3("FirstName") & " (" & row3("Class") & ")"
            tvStudents.Nodes(TopRoot).Nodes(FirstRoot).Nodes.Add(strName2)
        Next

        TopRoot = TopRoot + 1
        tvStudents.EndUpdate()
    End Sub

    Private Sub TabPage9_VisibleChanged(sender As Object, e As System.EventArgs) Handles TabPage9.VisibleChanged
        If TabPage9.Visible Then
            Me.Cursor = Windows.Forms.Cursors.WaitCursor
            TreeViewFill()
            SetStudentCountMessage()
            dtpPrintStudentProgramTo.Value = SelectLastExamProgramDate() 'sets the end date of the printed program to the date of the last exam.
            Me.Cursor = Windows.Forms.Cursors.Default
        End If
    End Sub

    Private Function SelectLastExamProgramDate() As Date
        ' Starts from the value of GetDateTimeFromSQLServer and replaces it with the first row of
        ' the descending list, which is the latest ExamDate, if any exams exist.
        SelectLastExamProgramDate = GetDateTimeFromSQLServer()
        Dim dtDateOfLastProgram As DataTable
        Dim strSQL = "SELECT [ExamDate] FROM [tblExams_TimeTable] ORDER BY ExamDate DESC"
        dtDateOfLastProgram = RunSqlAccessR(strSQL, -10, 0)
        If dtDateOfLastProgram.Rows.Count > 0 Then
            SelectLastExamProgramDate = dtDateOfLastProgram.Rows(0).Item("ExamDate")
        End If
    End Function


    ''' <summary>
    ''' Checking a parent checks its children, and checking a student mirrors the check onto the
    ''' same AM in the other list. Afterwards the parents up the chain are recomputed. Whenever the
    ''' handler itself sets a node that must not cascade further, it detaches itself first.
    ''' </summary>
    Private Sub TvStudents_AfterCheck(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tvStudents.AfterCheck
        Me.Cursor = Windows.Forms.Cursors.WaitCursor

        If e.Node.Text = "Όλοι οι Μαθητές" Then
            For Each node As TreeNode In e.Node.Nodes
                If node.Text = "Αλφαβητικά" Then
                    RemoveHandler tvStudents.AfterCheck, AddressOf TvStudents_AfterCheck
                    node.Checked = e.Node.Checked
                    AddHandler tvStudents.AfterCheck, AddressOf TvStudents_AfterCheck
                End If
            Next 'END OF ΟΛΟΙ
        End If

        ' Setting a child's Checked re-enters this handler for that child. This is how the check
        ' cascades down through the levels and how each student gets synced with its twin.
        If e.Node.Nodes.Count > 0 Then
            'check/uncheck the child nodes together with their parent.
            For Each node As TreeNode In e.Node.Nodes
                node.Checked = e.Node.Checked
            Next

        Else
            'a student node: the same student is checked in the other list too.
            Dim selNode As TreeNode
            selNode = e.Node

            ' Depth tells the two lists apart. An alphabetical student sits at root → Αλφαβητικά →
            ' student, so its third ancestor is Nothing. A class student sits at root → letter →
            ' class → student.
            Dim studentAM As String = Microsoft.VisualBasic.Left(selNode.Text, InStr(selNode.Text, " ") - 1) 'this is the AM of the student

            'check all class lists, because we do not know from which class is the child student
            If IsNothing(selNode.Parent.Parent.Parent) Then
                ' a student of the alphabetical list is clicked
                For Each node As TreeNode In tvStudents.Nodes.Item(0).Nodes
                    For Each node2 As TreeNode In node.Nodes
                        For Each node3 As TreeNode In node2.Nodes
                            ' at this point they all are students of a class
                            Dim childAM As String = Microsoft.VisualBasic.Left(node3.Text, InStr(node3.Text, " ") - 1)  'this is the AM of the student
                            If studentAM = childAM Then
                                'this is the student child. Check it.
                                If node3.Checked <> selNode.Checked Then node3.Checked = selNode.Checked
                            End If
                        Next
                    Next
                Next


            Else
                ' a student of a class is clicked
                For Each node As TreeNode In tvStudents.Nodes.Item(0).Nodes
                    ' Under a letter node, node2 is a class with student children. Under
                    ' Αλφαβητικά, node2 is a student with no children, so only that list passes
                    ' the test.
                    For Each node2 As TreeNode In node.Nodes
                        ' at this point they all are classes or students of the alphabetical list
                        If node2.Nodes.Count = 0 Then
                            ' only the alphabetical list is processed
                            Dim childAM As String = Microsoft.VisualBasic.Left(node2.Text, InStr(node2.Text, " ") - 1)  'this is the AM of the student
                            If studentAM = childAM Then
                                'this is the student child. Check it.
                                If node2.Checked <> selNode.Checked Then node2.Checked = selNode.Checked
                            End If
                        End If
                    Next
                Next
            End If


        End If

        Dim node1 As TreeNode
        node1 = e.Node

        ' Walks up to the root. An unchecked node unchecks its parent, and a parent whose children
        ' are all checked becomes checked. For example, checking the last unchecked student of A1
        ' checks A1, and also "Τάξη A" if A2 is already checked.
        While Not (IsNothing(node1.Parent))
            Dim child As TreeNode
            If Not node1.Checked Then
                RemoveHandler tvStudents.AfterCheck, AddressOf TvStudents_AfterCheck
                node1.Parent.Checked = False
                AddHandler tvStudents.AfterCheck, AddressOf TvStudents_AfterCheck
            End If

            Dim AllChildsTrue As Boolean = True
            For Each child In node1.Parent.Nodes
                AllChildsTrue = AllChildsTrue And child.Checked
            Next

            If AllChildsTrue Then  'Check the Father node
                RemoveHandler tvStudents.AfterCheck, AddressOf TvStudents_AfterCheck
                node1.Parent.Checked = True
                AddHandler tvStudents.AfterCheck, AddressOf TvStudents_AfterCheck
            End If
            node1 = node1.Parent
        End While

        SetStudentCountMessage()
        Me.Cursor = Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Updates the label from the number of checked class-list students.
    ''' </summary>
    Private Sub SetStudentCountMessage()
        Dim nCount As Integer = CountStudents()
        If nCount = 0 Then
            lblStudentsSelected.Text = "Δεν έχετε επιλέξει κανένα μαθητή"
        Else
            lblStudentsSelected.Text = "Έχετε επιλέξει " & nCount & " μαθητές/τριες."
        End If
    End Sub

    ''' <summary>
    ''' Counts checked nodes exactly three levels below the root. Those are class-list students; the
    ''' Αλφαβητικά students sit one level higher and are skipped, so each student is counted once.
    ''' </summary>
    Private Function CountStudents()
        Dim node1 As Integer = 0
        tvStudents.Nodes(0).Expand()

        For Each child3 As TreeNode In tvStudents.Nodes.Item(0).Nodes
            For Each child2 As TreeNode In child3.Nodes
                For Each child As TreeNode In child2.Nodes
                    If child.Checked Then
                        node1 += 1
                    End If
                Next
            Next
        Next

        Return node1
    End Function

    Private Function GetSelectedAMs()
        'Get the checked nodes
        Dim CheckedArray As String() = Nothing

        ' Uses the same three-level walk as CountStudents, so the selection is read only from the
        ' class lists. Sync keeps the alphabetical list matching them.
        For Each cls As TreeNode In tvStudents.Nodes.Item(0).Nodes
            For Each childcls As TreeNode In cls.Nodes
                For Each child As TreeNode In childcls.Nodes
                    If child.Checked Then
                        Dim AM = Microsoft.VisualBasic.Left(child.Text, InStr(child.Text, " ") - 1)
                        ' The array grows by one element for each checked student and stays
                        ' Nothing when nothing is checked.
                        If IsNothing(CheckedArray) Then
                            ReDim CheckedArray(0)
                        Else
                            ReDim Preserve CheckedArray(CheckedArray.Length)
                        End If
                        CheckedArray(CheckedArray.Length - 1) = AM
                    End If
                Next
            Next
        Next


        'Get the selected students AM and class from dtExams_Students
        Dim ssql As String = "SELECT DISTINCT tblExams_Students.AM, Class, LastName, FirstName
FROM tblExams_Students
JOIN
Students ON Students.AM=tblExams_Students.AM
JOIN 
tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject
JOIN
tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject
WHERE ExamDate>='" & dtpPrintStudentProgramFrom.Value.ToString("yyyy/MM/dd") & "' AND ExamDate<='" & dtpPrintStudentProgramTo.Value.ToString("yyyy/MM/dd") & "'
ORDER BY Class, LastName, FirstName, AM"
        ' The rows are the students with at least one exam between the From and To dates, which
        ' are compared as yyyy/MM/dd text.
        Dim dt As DataTable = RunSqlAccessR(ssql, -10, 0)
        Dim studentsAMs As String() = Nothing
        For Each r As DataRow In dt.Rows
            ' Keeps only the students who are both checked and examined in the range. The function
            ' returns Nothing when no student meets both conditions.
            If Not IsNothing(CheckedArray) AndAlso CheckedArray.Contains(r.Item("AM")) Then
                If IsNothing(studentsAMs) Then
                    ReDim studentsAMs(0)
                Else
                    ReDim Preserve studentsAMs(studentsAMs.Length)
                End If
                studentsAMs(studentsAMs.Length - 1) = r.Item("AM")
            End If
        Next

        Return studentsAMs
    End Function

    Private Sub CmdPrintStudentProgram_Click(sender As System.Object, e As System.EventArgs) Handles cmdPrintStudentProgram.Click
        Dim AMsArray As String() = Nothing
        ' The result is used only to decide between printing and showing the message.
        AMsArray = GetSelectedAMs()
        If Not IsNothing(AMsArray) Then
            PrintStudentProgram()
        Else
            MessageBox.Show("Δεν έχετε επιλέξει κανένα μαθητή ή οι μαθητές που έχετε επιλέξει δεν έχουν κανένα εξεταζόμενο μάθημα.", "Ακύρωση Εκτύπωσης", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
    End Sub


    '  Printing Part!

    'Print the exam program of the selected students.
    Public Sub PrintStudentProgram()
        ' The page and record counters are reset before the document is built.
        PageNo = 1
        LastRec = 0
        Dim pd As New PrintDocument

        ' PrintDocument2_PrintPage renders each page.
        AddHandler pd.PrintPage, AddressOf PrintDocument2_PrintPage
        ' Also reset at the start of each rendering, so printing from the preview starts again
        ' at the first page and record.
        AddHandler pd.BeginPrint, AddressOf ResetReportCounters

        Dim ppd As New PrintDialog

        Dim result As DialogResult
        ' Switches to A4 if the printer offers it; otherwise the printer's default size is kept.
        For i = 0 To pd.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If pd.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = PaperKind.A4 Then
                pd.DefaultPageSettings.PaperSize = pd.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                Exit For
            End If
        Next
        ' Margins are in hundredths of an inch, so 54 gives 0.54 inch at the sides and the bottom
        ' margin is 0.8 inch.
        pd.DefaultPageSettings.Margins.Left = 54
        pd.DefaultPageSettings.Margins.Right = 54
        pd.DefaultPageSettings.Margins.Top = 50
        pd.DefaultPageSettings.Margins.Bottom = 80

        ppd.Document = pd
        result = ppd.ShowDialog()

        ' OK prints directly. Any other result of the print dialog opens a preview of the same
        ' document instead.
        If result = DialogResult.OK Then
            pd.Print()
        Else

            Dim ppvw As New PrintPreviewDialog
            ppvw.Document = pd
            ppvw.ShowDialog()
            ppvw.Dispose()

        End If
        ppd.Dispose()
        pd.Dispose()
    End Sub 'PrintStudentProgram

End Class
