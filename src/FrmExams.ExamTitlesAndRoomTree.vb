' Builds the heading strings for exam printouts and fills the room/date tree on the rooms tab.
' GetTitles starts from a dictionary of default headings. Depending on which of AM, Subject and
' CurrentTeacher is set, it rebuilds one heading from the school settings and the exam-type
' lookups, and blanks the others. IsSubjectGymnasiou, examType and examTypeCode each read the
' subject's row in tblExams_SubjectOfficialName. TreeViewRoomsFill builds a three-level tree
' grouped by room or by date and start time, and the tab and radio handlers call it.
' TvRooms_AfterCheck spreads check marks down and up, then SetRoomsCountMessage shows CountRooms'
' tally of checked leaves.
Imports Microsoft.VisualBasic.ApplicationServices

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The three branches below are selected by the arguments. A nonzero AM gives the student
    ''' programme title. AM = 0 with a Subject gives the room list title and class subtitle. AM = 0
    ''' with no Subject but a CurrentTeacher gives the teacher title. Each key whose branch is not
    ''' taken is set to "". For example, AM = 0, Subject "X" and teacher "" fill only the two
    ''' KatalogosAithousas keys.
    ''' </summary>
    Private Function GetTitles(AM As Integer, Subject As String, CurrentTeacher As String) As Dictionary(Of String, String)
        Dim TitlesDictionary As New Dictionary(Of String, String) From {
                {"AtomikoMathiti", "ΑΤΟΜΙΚΟ ΠΡΟΓΡΑΜΜΑ ΕΞΕΤΑΣΕΩΝ"},
                {"KatalogosAithousas_Title", "ΚΑΤΑΛΟΓΟΣ ΜΑΘΗΤΩΝ ΑΙΘΟΥΣΑΣ"},
                {"KatalogosAithousas_Class", "ΤΑΞΗΣ"},
                {"atomikokathigiti", "ΕΝΙΑΙΩΝ ΓΡΑΠΤΩΝ ΤΕΛΙΚΩΝ ΠΡΟΑΓΩΓΙΚΩΝ ΚΑΙ ΑΠΟΛΥΤΗΡΙΩΝ ΕΞΕΤΑΣΕΩΝ "}
                }

        ' Each branch below reads ts(0).SchoolYear, so Settings_ needs at least one row before any
        ' title can be built.
        Dim ts = (From Settings In Settings_
                  Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear"), SchoolType = Settings("SchoolType"))

        Dim CountAllTeachers = (From u In tblUsers_
                                Where u("userPrivilages") = 3
                                Select u).Count

        ' These run even when Subject is empty. The lookup then finds no row, so examType returns
        ' its fallback label and examTypeCode returns 1. The label is stripped of accents and
        ' uppercased to match the all-caps title text.
        Dim Type2Show As String = examType(Subject)
        Dim TypeCode As Integer = examTypeCode(Subject)
        Type2Show = My.Forms.frmSelectTeacher.RemoveDiacritics(Type2Show).ToString.ToUpper

        If AM <> 0 Then
            Dim sql As String = "SELECT DISTINCT tblExams_Students.ExamsSubject, ExamRoom, Class, FirstName, LastName, tblExams_Subjects.StartTime, tblExams_Subjects.EndTime, ExamDate " &
                            "FROM tblExams_Students JOIN Students ON Students.AM=tblExams_Students.AM " &
                            "JOIN tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject " &
                            "JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject " &
                            "WHERE tblExams_Students.AM=" & AM & " " &
                            "ORDER BY ExamDate"
            Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)
            Dim TitleAtomikou As String = ""

            ' The student title is the fixed heading followed by the school year from settings.
            TitleAtomikou = "ΑΤΟΜΙΚΟ ΠΡΟΓΡΑΜΜΑ ΕΞΕΤΑΣΕΩΝ " & ts(0).SchoolYear
            TitlesDictionary("AtomikoMathiti") = TitleAtomikou
        Else
            TitlesDictionary("AtomikoMathiti") = ""
        End If

        If AM = 0 And Subject <> "" Then

            ' The school level word defaults to the lyceum one and switches to the gymnasium one
            ' when IsSubjectGymnasiou returns True.
            Dim TaxiMathimatos As String = "ΛΥΚΕΙΟΥ"
            If IsSubjectGymnasiou(Subject) = True Then TaxiMathimatos = "ΓΥΜΝΑΣΙΟΥ"
            ' Collects the distinct first character of OMP for students enrolled in the subject,
            ' skipping empty ones. The first row becomes the class letter, so the subject must
            ' have at least one such student. Apostrophes in the subject are doubled to keep the
            ' SQL literal intact.
            Dim sql As String = "SELECT DISTINCT LEFT(OMP,1) AS Class FROM [tblExams_Students] JOIN Students ON Students.AM=[tblExams_Students].AM WHERE LEFT(OMP,1)<>'' AND ExamsSubject ='" & Replace(Subject, "'", "''") & "'"
            Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)
            Dim tmima As String = dt.Rows(0).Item("Class")
            Dim ToTitlos As String = "ΕΝΙΑΙΕΣ ΤΕΛΙΚΕΣ ΠΡΟΑΓΩΓΙΚΕΣ ΚΑΙ ΑΠΟΛΥΤΗΡΙΕΣ ΓΡΑΠΤΕΣ ΕΞΕΤΑΣΕΙΣ "
            Dim SubtitleClass As String = " " & TaxiMathimatos
            Dim tt = Now
            sql = "SELECT ExamDate FROM tblExams_TimeTable WHERE ExamsSubject='" & Replace(Subject, "'", "''") & "'"
            Dim dt1 As DataTable = RunSqlAccessR(sql, -10, 0)

            If dt1.Rows.Count > 0 Then
                If IsDate(dt1.Rows(0).Item("ExamDate")) Then tt = dt1.Rows(0).Item("ExamDate")
            End If

            ' This replaces the initial ToTitlos value. The subtitle is the class letter, an
            ' accent mark, the fixed class word and the level word, e.g. letter "Β" at lyceum
            ' level gives "Β΄ ΤΑΞΗΣ ΛΥΚΕΙΟΥ".
            ToTitlos = "ΕΝΙΑΙΕΣ ΤΕΛΙΚΕΣ ΓΡΑΠΤΕΣ ΕΞΕΤΑΣΕΙΣ " & Type2Show & " " & ts(0).SchoolYear
            SubtitleClass = tmima & "΄ ΤΑΞΗΣ " & TaxiMathimatos

            ' Exam type codes 5, 11, 12 and 14 keep only the short prefix, the type label and the
            ' year. Code 13 keeps only the label and the year. Any other code keeps the default
            ' title built just above.
            Select Case TypeCode
                Case 5, 11, 12, 14
                    ToTitlos = "ΕΞΕΤΑΣΕΙΣ " & Type2Show & " " & ts(0).SchoolYear
                Case 13
                    ToTitlos = Type2Show & " " & ts(0).SchoolYear
            End Select
            TitlesDictionary("KatalogosAithousas_Title") = ToTitlos
            TitlesDictionary("KatalogosAithousas_Class") = SubtitleClass
        Else
            TitlesDictionary("KatalogosAithousas_Title") = ""
            TitlesDictionary("KatalogosAithousas_Class") = ""
        End If

        If AM = 0 And Subject = "" And CurrentTeacher <> "" Then
            Dim Titlos4Alla = ""
            ' Combines rooms the teacher supervises for regular student exams with rows from
            ' tblExams_ExtraRooms. Extra-room rows whose Comment is not the supervision marker get
            ' the comment appended in parentheses to the subject name. UNION drops duplicate rows,
            ' and the result is ordered by date and start time.
            Dim sql As String = "SELECT DISTINCT tblExams_Students.ExamsSubject, ExamRoom, Supervisor, ExamDate, tblExams_Subjects.StartTime, tblExams_Subjects.EndTime " &
            "FROM tblExams_Students JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject " &
            "JOIN tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject " &
            "WHere Supervisor='" & Replace(CurrentTeacher, "'", "''") & "' " &
             "UNION " &
             "SELECT CASE WHEN Comment='Επιτήρηση' " &
             "     THEN tblExams_ExtraRooms.ExamsSubject " &
             "ELSE CONCAT(tblExams_ExtraRooms.ExamsSubject, ' (',Comment, ')') " &
             "END AS ExamsSubject, ExamRoom, Supervisor, tblExams_ExtraRooms.ExamDate, tblExams_ExtraRooms.StartTime, EndTime " &
             "FROM tblExams_ExtraRooms JOIN tblExams_TimeTable ON tblExams_TimeTable.ExamsSubject=tblExams_ExtraRooms.ExamsSubject " &
             "WHere Supervisor='" & Replace(CurrentTeacher, "'", "''") & "' " &
             "ORDER BY Supervisor, ExamDate, StartTime"
            Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)
            Titlos4Alla = "ΕΝΙΑΙΕΣ ΤΕΛΙΚΕΣ ΠΡΟΑΓΩΓΙΚΕΣ ΚΑΙ ΑΠΟΛΥΤΗΡΙΕΣ ΓΡΑΠΤΕΣ ΕΞΕΤΑΣΕΙΣ " & ts(0).SchoolYear

            If dt.Rows.Count > 0 Then
                Dim dd As Date = dt.Rows(0).Item("ExamDate")
                If dd.Month = 12 Or dd.Month = 1 Then
                    Titlos4Alla = "ΕΝΙΑΙΕΣ ΤΕΛΙΚΕΣ ΠΡΟΑΓΩΓΙΚΕΣ ΚΑΙ ΑΠΟΛΥΤΗΡΙΕΣ ΓΡΑΠΤΕΣ ΕΞΕΤΑΣΕΙΣ " & ts(0).SchoolYear
                Else
                    Titlos4Alla = "ΕΝΙΑΙΕΣ ΤΕΛΙΚΕΣ ΠΡΟΑΓΩΓΙΚΕΣ ΚΑΙ ΑΠΟΛΥΤΗΡΙΕΣ ΓΡΑΠΤΕΣ ΕΞΕΤΑΣΕΙΣ " & ts(0).SchoolYear
                End If
            End If

            TitlesDictionary("atomikokathigiti") = Titlos4Alla
        Else
            TitlesDictionary("atomikokathigiti") = ""
        End If
        Return TitlesDictionary
    End Function
    ''' <summary>
    ''' Returns True when the subject's official-name row has SchoolType 2. With no such row, it
    ''' falls back to the school-wide SchoolType setting, and then to the timetable search below.
    ''' </summary>
    Private Function IsSubjectGymnasiou(Subject As String) As Boolean
        Dim ret As Boolean = False
        Dim sql As String = "SELECT * FROM tblExams_SubjectOfficialName WHERE ExamsSubject='" & Replace(Subject, "'", "''") & "'"
        Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)

        If dt.Rows.Count > 0 Then
            If dt.Rows(0).Item("SchoolType") = 2 Then ret = True
        Else
            Dim ts = (From Settings In Settings_
                      Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear"), SchoolType = Settings("SchoolType"))

            Dim CountAllTeachers = (From u In tblUsers_
                                    Where u("userPrivilages") = 3
                                    Select u).Count
            If ts(0).SchoolType = 2 Then
                ret = True
            Else
                ' The inner union gathers every student who is in a class or choice group that
                ' TimeTable2Use lists for Subject. It then takes those students' classes and
                ' choice groups. The outer query looks for any subject taught in those groups
                ' whose name contains one of two fixed names, in lower or upper case. Any match
                ' makes ret True.
                sql = "SELECT DISTINCT Subject FROM " & TimeTable2Use & " " &
                      "WHERE TmSynd IN (SELECT Class AS TmSynd FROM Students WHERE StudentID IN (SELECT StudentID FROM StudentChoices WHERE Choice IN (Select [TmSynd] From " & TimeTable2Use & " WHERE Subject='" & Replace(Subject, "'", "''") & "') " & vbCrLf &
                      "UNION" & vbCrLf &
                      "SELECT StudentID FROM Students WHERE Class IN (Select [TmSynd] From " & TimeTable2Use & " WHERE Subject='" & Replace(Subject, "'", "''") & "')) " & vbCrLf &
                      "UNION" & vbCrLf &
                      "SELECT Choice AS TmSynd FROM StudentChoices WHERE StudentID IN (SELECT StudentID FROM StudentChoices WHERE Choice IN (Select [TmSynd] From " & TimeTable2Use & " WHERE Subject='" & Replace(Subject, "'", "''") & "') " & vbCrLf &
                      "UNION" & vbCrLf &
                      "SELECT StudentID FROM Students WHERE Class IN (Select [TmSynd] From " & TimeTable2Use & " WHERE Subject='" & Replace(Subject, "'", "''") & "')) )" &
                      " AND (Subject like '%Αρχαιογνωσία%' OR Subject like '%ΑΡΧΑΙΟΓΝΩΣΙΑ%' OR Subject like '%Γεωγραφία%' OR Subject like '%ΓΕΩΓΡΑΦΙΑ%')"
                dt = RunSqlAccessR(sql, -10, 0)
                If dt.Rows.Count > 0 Then ret = True
            End If
        End If
        Return ret
    End Function


    ''' <summary>
    ''' Maps the subject's ExamType column to a label through the ExamTypes dictionary. When there
    ''' is no row, or the code is not a key, it returns the fixed fallback label.
    ''' </summary>
    Private Function examType(Subject As String) As String
        Dim ret As String = "Απροσδιόριστο"
        Dim sql As String = "SELECT * FROM tblExams_SubjectOfficialName WHERE ExamsSubject='" & Replace(Subject, "'", "''") & "'"
        Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)

        If dt.Rows.Count > 0 AndAlso ExamTypes.ContainsKey(dt.Rows(0).Item("ExamType")) = True Then
            ret = ExamTypes(dt.Rows(0).Item("ExamType"))
        Else
            ret = "Προαγωγής/Απόλυσης"
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Uses the same lookup and key test as examType, so the code and the label come from the same
    ''' row. Otherwise the result is 1. The Integer is returned as String, and GetTitles converts it
    ''' back to Integer.
    ''' </summary>
    Private Function examTypeCode(Subject As String) As String
        Dim ret As Integer = 1
        Dim sql As String = "SELECT * FROM tblExams_SubjectOfficialName WHERE ExamsSubject='" & Replace(Subject, "'", "''") & "'"
        Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)

        If dt.Rows.Count > 0 Then
            If ExamTypes.ContainsKey(dt.Rows(0).Item("ExamType")) = True Then
                ret = dt.Rows(0).Item("ExamType")
            End If
        End If
        Return ret
    End Function


    'Tab11
    Private Sub TreeViewRoomsFill()
        ' The tree is a single root. Under it sits one child per room, with date/time
        ' grandchildren, or one child per date and start time, with room grandchildren. The method
        ' loads the distinct keys into dt, then repeatedly takes row 0, adds its nodes and deletes
        ' every dt row with the same key until dt is empty. The variable i counts the children
        ' added so far, so Nodes(i) is always the child just added.
        Dim sql As String
        Dim dt As DataTable
        Dim rootIndex As Integer = 0

        ' BeginUpdate and EndUpdate stop the control repainting on every Add during the rebuild.
        tvRooms.BeginUpdate()
        tvRooms.Nodes.Clear()

        Dim i As Integer = 0

        If rbRooms.Checked Then
            ' try_cast turns numeric room names into numbers and ISNULL gives 10000 to the rest,
            ' so rooms sort numerically with named rooms last. For example "10", "2" and "Lab" get
            ' R values 10, 2 and 10000 and come out as 2, 10, Lab.
            sql = "SELECT DISTINCT ExamRoom, ISNULL(try_cast(ExamRoom as int), 10000 ) AS R" &
                            " FROM tblExams_Students" &
                            " WHERE ExamRoom<>''" &
                            " ORDER BY R "
        Else
            sql = "SELECT DISTINCT ExamDate, tblExams_Subjects.StartTime" &
                            " FROM tblExams_TimeTable JOIN tblExams_Subjects ON tblExams_TimeTable.ExamsSubject=tblExams_Subjects.ExamsSubject" &
                            " ORDER BY ExamDate, tblExams_Subjects.StartTime"
        End If
        dt = RunSqlAccessR(sql, -10, 0)
        i = 0

        ' The root node is added only when the first row is processed. An empty query therefore
        ' leaves the tree with no nodes, and CountRooms then returns 0.
        Do While dt.Rows.Count > 0
            If tvRooms.Nodes.Count = 0 Then
                If rbRooms.Checked Then
                    tvRooms.Nodes.Add("Όλες οι Αίθουσες")
                Else
                    tvRooms.Nodes.Add("Όλες οι Ημερομηνίες")
                End If
            End If

            If rbRooms.Checked Then
                Dim iRoom As String = dt.Rows(0).Item("ExamRoom")
                ' All second-level nodes hang under Nodes(rootIndex), which stays 0.
                tvRooms.Nodes(rootIndex).Nodes.Add(iRoom)

                sql = "SELECT DISTINCT ExamDate, tblExams_Subjects.StartTime" &
                            " FROM tblExams_TimeTable JOIN tblExams_Subjects ON tblExams_TimeTable.ExamsSubject=tblExams_Subjects.ExamsSubject" &
                            " JOIN tblExams_Students ON tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject" &
                            " WHERE ExamRoom='" & Replace(iRoom, "'", "''") & "'" &
                            " ORDER BY ExamDate, StartTime"
                Dim DatesDt As DataTable = RunSqlAccessR(sql, -10, 0)

                For Each iDateRow As DataRow In DatesDt.Rows
                    Dim iDate As String = CDate(iDateRow.Item("ExamDate")).ToString("ddd dd/MM/yyyy") & " " & CDate(iDateRow.Item("StartTime")).ToString("HH:mm")
                    tvRooms.Nodes(rootIndex).Nodes(i).Nodes.Add(iDate)
                Next

                i += 1

                ' Removing every row for this room is what moves the loop forward, since the next
                ' pass reads the new row 0.
                Dim RowsToRemove() As DataRow = dt.Select("ExamRoom = '" & Replace(iRoom, "'", "''") & "'")
                For Each RowToRemove As DataRow In RowsToRemove
                    dt.Rows.Remove(RowToRemove)
                Next
            Else
                Dim iDate As Date = dt.Rows(0).Item("ExamDate")
                Dim StartTime As Date = dt.Rows(0).Item("StartTime")

                sql = "SELECT DISTINCT ExamRoom, ISNULL(try_cast(ExamRoom as int), 10000 ) AS R" &
                      " FROM tblExams_TimeTable JOIN tblExams_Subjects ON tblExams_TimeTable.ExamsSubject=tblExams_Subjects.ExamsSubject" &
                      " JOIN tblExams_Students ON tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject" &
                      " WHERE ExamDate='" & iDate.ToString("yyyy/MM/dd") & "' AND tblExams_Subjects.StartTime Like '" & StartTime.ToString("HH:mm") & "%'" &
                      "  AND ExamRoom<>''" &
                      " ORDER BY R"

                Dim Rooms_dt As DataTable = RunSqlAccessR(sql, -10, 0)

                ' A date slot with no non-empty room gets no child node and does not advance i,
                ' which keeps i equal to the child count.
                If Rooms_dt.Rows.Count > 0 Then
                    tvRooms.Nodes(rootIndex).Nodes.Add(iDate.ToString("ddd dd/MM/yyyy") & " " & StartTime.ToString("HH:mm"))

                    For Each RoomRow As DataRow In Rooms_dt.Rows
                        Dim iRoom As String = RoomRow.Item(0)
                        tvRooms.Nodes(rootIndex).Nodes(i).Nodes.Add(iRoom)
                    Next
                    i += 1
                End If

                ' Deletes the rows for this date and start time whether or not a node was added,
                ' so the next pass moves to the next slot.
                Dim RowsToRemove() As DataRow = dt.Select("ExamDate='" & iDate.ToString("yyyy/MM/dd") & "' AND StartTime like '" & StartTime.ToString("HH:mm") & "%'")
                For Each RowToRemove As DataRow In RowsToRemove
                    dt.Rows.Remove(RowToRemove)
                Next
            End If
        Loop
        tvRooms.EndUpdate()
    End Sub

    ''' <summary>
    ''' When neither radio button is checked, setting rbRooms fires RbRooms_CheckedChanged, which
    ''' fills the tree and the label. That works because TabPage11.Visible is already True at this
    ''' point.
    ''' </summary>
    Private Sub TabPage11_VisibleChanged(sender As Object, e As EventArgs) Handles TabPage11.VisibleChanged
        'TabPage11 - Rooms and Dates
        If TabPage11.Visible Then
            Me.Cursor = Cursors.WaitCursor
            If rbRooms.Checked = False And rbDates.Checked = False Then
                rbRooms.Checked = True
            Else
                TreeViewRoomsFill()
                SetRoomsCountMessage()

            End If
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Setting each child's Checked fires this handler again for that child, so a check spreads
    ''' down through every level. The loop then walks up from the node to the root. An unchecked
    ''' node unchecks its parent, and a parent whose children are all checked becomes checked.
    ''' </summary>
    Private Sub TvRooms_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles tvRooms.AfterCheck
        Me.Cursor = Cursors.WaitCursor

        If e.Node.Nodes.Count > 0 Then
            For Each mNode As TreeNode In e.Node.Nodes
                mNode.Checked = e.Node.Checked
            Next
        Else
        End If

        Dim mParentNode As TreeNode = e.Node
        Do While IsNothing(mParentNode.Parent) = False
            If mParentNode.Checked = False Then
                ' The handler is detached while the parent changes. Otherwise the parent's own
                ' AfterCheck would push its new state back down onto every sibling.
                RemoveHandler tvRooms.AfterCheck, AddressOf TvRooms_AfterCheck
                mParentNode.Parent.Checked = False
                AddHandler tvRooms.AfterCheck, AddressOf TvRooms_AfterCheck
            End If

            Dim allSiblingsChecked As Boolean = True
            For Each mNode As TreeNode In mParentNode.Parent.Nodes
                allSiblingsChecked = allSiblingsChecked And mNode.Checked
            Next
            If allSiblingsChecked = True Then
                RemoveHandler tvRooms.AfterCheck, AddressOf TvRooms_AfterCheck
                mParentNode.Parent.Checked = True
                AddHandler tvRooms.AfterCheck, AddressOf TvRooms_AfterCheck
            End If

            mParentNode = mParentNode.Parent
        Loop
        ' Runs on every event, including the nested ones for children, so the label always matches
        ' the final tree state.
        SetRoomsCountMessage()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Picks the none, singular or plural message from the count of checked leaf nodes.
    ''' </summary>
    Private Sub SetRoomsCountMessage()
        Dim EpilegmenesBare As Integer = CountRooms()
        Const SingularLabel As String = " καταχώρηση"
        If EpilegmenesBare = 0 Then
            lblRoomsDatesSelected.Text = "Δεν έχετε επιλέξει καμία καταχώρηση"
        ElseIf EpilegmenesBare = 1 Then
            lblRoomsDatesSelected.Text = "Έχετε επιλέξει " & EpilegmenesBare & SingularLabel
        Else
            lblRoomsDatesSelected.Text = "Έχετε επιλέξει " & EpilegmenesBare & " καταχωρήσεις"
        End If

    End Sub

    ''' <summary>
    ''' Counts only checked third-level nodes, so the root and the second-level group nodes are
    ''' never counted. For example, a room with three dates all checked adds 3. It also expands the
    ''' root node as a side effect.
    ''' </summary>
    Private Function CountRooms()

        Dim Ret As Integer = 0
        If tvRooms.Nodes.Count > 0 Then
            tvRooms.Nodes(0).Expand()
            For Each RommsDates As TreeNode In tvRooms.Nodes(0).Nodes
                For Each RoomsDateTime As TreeNode In RommsDates.Nodes
                    If RoomsDateTime.Checked Then
                        Ret += 1
                    End If
                Next
            Next
        End If
        Return Ret
    End Function

    ''' <summary>
    ''' CheckedChanged fires on both buttons when the choice switches. Rebuilding only on the button
    ''' that becomes checked avoids filling the tree twice, and the Visible test skips the work
    ''' while the tab is hidden.
    ''' </summary>
    Private Sub RbRooms_CheckedChanged(sender As Object, e As EventArgs) Handles rbRooms.CheckedChanged
        If rbRooms.Checked = True And TabPage11.Visible Then
            Me.Cursor = Cursors.WaitCursor
            TreeViewRoomsFill()
            SetRoomsCountMessage()
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub RbDates_CheckedChanged(sender As Object, e As EventArgs) Handles rbDates.CheckedChanged
        If rbDates.Checked = True And TabPage11.Visible Then
            Me.Cursor = Cursors.WaitCursor
            TreeViewRoomsFill()
            SetRoomsCountMessage()
            Me.Cursor = Cursors.Default
        End If
    End Sub

End Class
