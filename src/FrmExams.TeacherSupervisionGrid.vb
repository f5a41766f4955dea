' Fills the teacher supervision grid on the exams form. Teacher rows and totals come from
' dgvTotalsPartGR. Then one combo-box column is added for each distinct exam date and start time,
' and each teacher's cell in it is filled with the rooms that teacher supervises in that session.
' Session columns are named from their date and time, and that name is later split and parsed to
' query the rooms, so the naming and the parsing must stay in step. With ForPrinting set, cells
' get a joined text shaped by cbExportSups, and teachers with no duties can be dropped when
' chkRemoveEmpty is checked.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.FileIO

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds dgvTeacherSup from scratch on every call. ForPrinting switches each session cell
    ''' from a single room to the export text and enables the empty-row removal at the end.
    ''' </summary>
    Private Sub LoaddgnTeacherSup(Optional ForPrinting As Boolean = False)
        Dim ExtraComment As String = ""

        If TimeTable2Use = "tblExams_TeacherTimeTable" Then
            ExtraComment = ""
        End If
        Dim SqlStr As String
        Dim dt As DataTable = dgvTotalsPartGR()
        Dim dtRms As DataTable
        Dim idx, SupidxGR, SupidxTot As Integer

        ' The loop bound is read once, before any removal, so removing index 0 that many times
        ' clears every column even though the count shrinks as it goes.
        For i As Integer = 0 To dgvTeacherSup.ColumnCount - 1
            dgvTeacherSup.Columns.RemoveAt(0)
        Next

        dgvTeacherSup.Columns.Add("A/A", "A/A")
        ' Rows are created first so the per-column loop below can address them by index, with dt
        ' row i mapping to grid row i. A/A is rewritten with the same idx + 1 for every column,
        ' which is harmless.
        For Each row As DataRow In dt.Rows
            dgvTeacherSup.Rows.Add()
        Next
        For Each Col As DataColumn In dt.Columns
            dgvTeacherSup.Columns.Add(Col.ColumnName, Col.ColumnName)
            idx = 0
            For Each row As DataRow In dt.Rows
                dgvTeacherSup.Rows(idx).Cells("A/A").Value = idx + 1
                dgvTeacherSup.Rows(idx).Cells(Col.ColumnName).Value = row(Col)
                idx = idx + 1
            Next
        Next

        ' Each distinct date and start time pair becomes one session column.
        SqlStr = "SELECT DISTINCT ExamDate, StartTime FROM tblExams_TimeTable"
        dtRms = RunSqlAccessR(SqlStr)

        For Each row As DataRow In dtRms.Rows
            Dim ExamDateGr As DateTime = row("ExamDate")
            Dim ExamTimeGr As DateTime = row("StartTime")

            ' Name, header and property name all hold the day abbreviation, the dd/MM/yyyy date
            ' and the HH:mm time, separated by single spaces. The loop further down splits this
            ' name on spaces and reads the date from the second part and the time from the third.
            Dim TADateComboBoxColumn As New DataGridViewComboBoxColumn With {
                .DataPropertyName = ExamDateGr.ToString("ddd dd/MM/yyyy") & " " & ExamTimeGr.ToString("HH:mm"),
                .HeaderText = ExamDateGr.ToString("ddd dd/MM/yyyy") & " " & ExamTimeGr.ToString("HH:mm"),
                .Name = ExamDateGr.ToString("ddd dd/MM/yyyy") & " " & ExamTimeGr.ToString("HH:mm")
            }

            ' The list holds every room used by students (ID '0'), every extra room with its own
            ' ID, and one blank entry, so a cell can be cleared. Each column gets its own table,
            ' so text appended to one column's list while printing does not show in another
            ' column.
            SqlStr = "SELECT '0' AS tblExams_ExtraRoomsID, [ExamRoom] AS Room  FROM tblExams_Students WHERE ExamRoom<>'' GROUP BY ExamRoom UNION SELECT tblExams_ExtraRoomsID, [ExamRoom] AS Room  FROM tblExams_ExtraRooms WHERE ExamRoom NOT IN ('') GROUP BY ExamRoom,tblExams_ExtraRoomsID,Comment UNION SELECT  '0' AS tblExams_ExtraRoomsID, ''"
            Dim dtRms1 As DataTable = RunSqlAccessR(SqlStr)
            TADateComboBoxColumn.DataSource = dtRms1
            TADateComboBoxColumn.DisplayMember = "Room"
            dgvTeacherSup.Columns.Add(TADateComboBoxColumn)
        Next

        ' Only position decides this: A/A plus the first eight dt columns are locked. A change in
        ' the column order of dgvTotalsPartGR shifts which columns can be edited.
        For i As Integer = 0 To dgvTeacherSup.ColumnCount - 1
            If i < 9 Then
                dgvTeacherSup.Columns(i).ReadOnly = True
            Else
                dgvTeacherSup.Columns(i).ReadOnly = False
            End If
        Next

        Dim w As Integer = 30
        For Each Column As DataGridViewColumn In dgvTeacherSup.Columns
            Select Case Column.Name
                Case "A/A"
                    Column.Width = w + 10
                Case "ΟΝΟΜΑΤΕΠΩΝΥΜΟ"
                    Column.Width = 200
                Case "Γρ."
                    Column.Width = w + 10
                Case "Ε"
                    Column.Width = w
                Case "Α"
                    Column.Width = w
                Case "Δ"
                    Column.Width = w
                Case "Π"
                    Column.Width = w
                Case "Λ"
                    Column.Width = w
                Case "Συν."
                    Column.Width = w + 10
                Case "L"
                    Column.Width = w
                Case "Μ"
                    Column.Width = w
                Case "Ο"
                    Column.Width = w
                Case Else
                    Column.Width = 200
            End Select
            ' A column named after an ExtraSup key is made narrow, overriding the width chosen
            ' above.
            If ExtraSup.ContainsKey(Column.Name) Then
                Column.Width = w
            End If
        Next
        ' Freezing Συν. also freezes every column to its left, so teacher details stay visible
        ' while session columns scroll. dt must contain a column with this name.
        dgvTeacherSup.Columns("Συν.").Frozen = True

        For Each Column As DataGridViewColumn In dgvTeacherSup.Columns
            ' Only session columns should pass this filter. Any other column from dt that is
            ' neither listed here nor an ExtraSup key would reach the split and date parse below.
            If Column.Name <> "A/A" And Column.Name <> "ΟΝΟΜΑΤΕΠΩΝΥΜΟ" And Column.Name <> "Γρ." And
            Column.Name <> "Ε" And Column.Name <> "Α" And Column.Name <> "Δ" And
            Column.Name <> "Π" And Column.Name <> "Λ" And Column.Name <> "Συν." And
            Column.Name <> "L" And Column.Name <> "Μ" And Column.Name <> "Ο" And
            Column.Name <> "%" And Not ExtraSup.ContainsKey(Column.Name) Then
                Dim ArrStr() As String = Split(Column.Name, " ")
                Dim StrDate As String = ArrStr(1)

                ' The pattern in format must match the dd/MM/yyyy text written into the column
                ' name, or ParseExact throws.
                Dim ExamDate As Date = Date.ParseExact(StrDate, format, System.Globalization.DateTimeFormatInfo.InvariantInfo, Globalization.DateTimeStyles.None)

                ' The HH:mm text becomes a Date through VB's implicit string conversion.
                Dim ExamTime As Date = ArrStr(2)
                ' Rooms that students sit in for this session are tagged 'Ε' and unioned with the
                ' extra rooms booked for it, which carry their own Comment. UNION also drops
                ' identical rows.
                SqlStr = "SELECT [ExamRoom]
      ,[Supervisor]
	  ,'Ε' AS [Comment]
  FROM [tblExams_Students]
  JOIN [tblExams_Subjects] ON [tblExams_Students].ExamsSubject=[tblExams_Subjects].ExamsSubject
  JOIN [tblExams_TimeTable] ON [tblExams_Students].ExamsSubject=[tblExams_TimeTable].ExamsSubject
WHERE ExamDate='" & ExamDate.ToString("yyy/MM/dd") & "' AND tblExams_Subjects.StartTime='" & ExamTime.ToString("HH:mm") & "'
                UNION
  SELECT [ExamRoom]
      
      ,[Supervisor]
,Comment
  FROM [tblExams_ExtraRooms]
  WHERE ExamDate='" & ExamDate.ToString("yyy/MM/dd") & "' AND StartTime='" & ExamTime.ToString("HH:mm") & "'"

                dtRms = RunSqlAccessR(SqlStr)
                For Each rowtea As DataGridViewRow In dgvTeacherSup.Rows
                    Dim Teach As String = rowtea.Cells("ΟΝΟΜΑΤΕΠΩΝΥΜΟ").Value

                    ' Supervisor is matched against the teacher name with VB Like, so pattern
                    ' characters such as * or ? in a name widen the match. The query is deferred
                    ' and runs again each time it is counted, indexed or enumerated.
                    Dim teacherRooms = From rom In dtRms.AsEnumerable Where rom.Item("Supervisor") Like Teach Select rom.Item("ExamRoom")
                    If ForPrinting = True Then

                        ' Any export option text not listed here falls back to the room-and-type
                        ' form.
                        Select Case cbExportSups.Text
                            Case "Αίθουσα - Τύπος Επιτήρησης"
                                teacherRooms = From rom In dtRms.AsEnumerable Where rom.Item("Supervisor") Like Teach Select rom.Item("ExamRoom") & " (" & GetKeyOrValue(ExtraSup, rom.Item("Comment")) & ")"
                            Case "Μόνο Αίθουσα"
                                teacherRooms = From rom In dtRms.AsEnumerable Where rom.Item("Supervisor") Like Teach Select rom.Item("ExamRoom")
                            Case "Μόνο Τύπος Επιτήρησης"
                                teacherRooms = From rom In dtRms.AsEnumerable Where rom.Item("Supervisor") Like Teach Select CObj(GetKeyOrValue(ExtraSup, rom.Item("Comment")))
                            Case Else
                                teacherRooms = From rom In dtRms.AsEnumerable Where rom.Item("Supervisor") Like Teach Select rom.Item("ExamRoom") & " (" & GetKeyOrValue(ExtraSup, rom.Item("Comment")) & ")"
                        End Select

                        ' A combo cell's value must appear in its column's list, or the grid
                        ' raises DataError when it draws the cell. So the printed text is appended
                        ' as a new row of that column's table.
                        Dim dtColumnRooms As DataTable = CType(Column, DataGridViewComboBoxColumn).DataSource
                        Dim dtr As DataRow = dtColumnRooms.NewRow

                        ' This keeps the first result, then adds positions 2 to Count only if they
                        ' are not already present, preserving order. For example, A1, A1, B2 gives
                        ' "A1, B2". With no match, FirstOrDefault adds Nothing and the join yields
                        ' an empty string.
                        Dim lstr As List(Of String) = New List(Of String)
                        lstr.Add(teacherRooms.FirstOrDefault())
                        For r As Integer = 2 To teacherRooms.Count
                            If Not lstr.Contains(teacherRooms(r - 1)) Then
                                lstr.Add(teacherRooms(r - 1))
                            End If
                        Next

                        Dim strTot As String = String.Join(", ", lstr.ToArray())

                        dtr("Room") = strTot

                        ' In room-and-type mode the text becomes only the first distinct room,
                        ' followed by all distinct types in parentheses. For example, rooms A1 and
                        ' B2 with types Ε and Ε give "A1 (Ε)". With no match the result is a
                        ' single space.
                        If cbExportSups.Text = "Αίθουσα - Τύπος Επιτήρησης" Then
                            Dim RoomsTypeSup = (From rom In dtRms.AsEnumerable Where rom.Item("Supervisor") Like Teach Select rom.Item("ExamRoom")).Distinct

                            Dim RoomsComment = (From rom In dtRms.AsEnumerable Where rom.Item("Supervisor") Like Teach Select GetKeyOrValue(ExtraSup, rom.Item("Comment"))).Distinct

                            lstr = New List(Of String)
                            Dim lstrRemDup As New List(Of String)
                            lstr.Add(RoomsTypeSup.FirstOrDefault())
                            For r As Integer = 1 To RoomsComment.Count
                                If Not lstrRemDup.Contains(RoomsComment(r - 1)) Then
                                    lstrRemDup.Add(RoomsComment(r - 1))
                                End If
                            Next

                            Dim strComm As String = ""
                            If lstrRemDup.Count > 0 Then
                                strComm = "(" & String.Join(", ", lstrRemDup.ToArray()) & ")"
                            End If

                            strTot = RoomsTypeSup.FirstOrDefault() & " " & strComm

                            dtr("Room") = strTot
                        End If

                        ' The appended entry takes ID 0, the same as rooms from student records.
                        dtr("tblExams_ExtraRoomsID") = 0

                        dtColumnRooms.Rows.Add(dtr)

                        CType(Column, DataGridViewComboBoxColumn).DataSource = dtColumnRooms
                        CType(Column, DataGridViewComboBoxColumn).DisplayMember = "Room"
                    End If

                    ' The same text is built again in the same way and written into the teacher's
                    ' cell, which is why it had to be added to the column's list first.
                    If ForPrinting = True Then

                        Dim lstr As List(Of String) = New List(Of String)
                        lstr.Add(teacherRooms.FirstOrDefault())
                        For r As Integer = 2 To teacherRooms.Count
                            If Not lstr.Contains(teacherRooms(r - 1)) Then
                                lstr.Add(teacherRooms(r - 1))
                            End If
                        Next

                        Dim strTot As String = String.Join(", ", lstr.ToArray())
                        rowtea.Cells(Column.Name).Value = strTot

                        If cbExportSups.Text = "Αίθουσα - Τύπος Επιτήρησης" Then
                            Dim RoomsTypeSup = (From rom In dtRms.AsEnumerable Where rom.Item("Supervisor") Like Teach Select rom.Item("ExamRoom")).Distinct

                            Dim RoomsComment = (From rom In dtRms.AsEnumerable Where rom.Item("Supervisor") Like Teach Select GetKeyOrValue(ExtraSup, rom.Item("Comment"))).Distinct

                            lstr = New List(Of String)
                            Dim lstrRemDup As New List(Of String)
                            lstr.Add(RoomsTypeSup.FirstOrDefault())
                            For r As Integer = 1 To RoomsComment.Count
                                If Not lstrRemDup.Contains(RoomsComment(r - 1)) Then
                                    lstrRemDup.Add(RoomsComment(r - 1))
                                End If
                            Next

                            Dim strComm As String = ""
                            If lstrRemDup.Count > 0 Then
                                strComm = "(" & String.Join(", ", lstrRemDup.ToArray()) & ")"
                            End If

                            strTot = RoomsTypeSup.FirstOrDefault() & " " & strComm

                            rowtea.Cells(Column.Name).Value = strTot
                        End If
                    Else
                        ' Outside printing, the cell gets only the first matching raw ExamRoom, so
                        ' a teacher with several rooms shows one. With no match the value is
                        ' Nothing and the cell stays empty.
                        rowtea.Cells(Column.Name).Value = teacherRooms.FirstOrDefault()
                    End If
                Next
            End If
        Next

        ' Only cells to the right of Συν., where the session columns sit, are checked for
        ' emptiness below.
        SupidxTot = dgvTeacherSup.Columns("Συν.").Index

        If ForPrinting = True And chkRemoveEmpty.Checked = True Then
            ' ArrTeach starts as Nothing and grows by one slot for each teacher whose session
            ' cells are all empty.
            Dim ArrTeach() As String = Nothing

            For r As Integer = 0 To dgvTeacherSup.RowCount - 1
                Dim IsEmpty As Boolean = True
                For c As Integer = SupidxTot + 1 To dgvTeacherSup.ColumnCount - 1
                    ' A cell counts as empty when it holds no text or only spaces. A single space
                    ' is the text the room-and-type format writes for a teacher with no duties.
                    If Trim(dgvTeacherSup(c, r).Value) <> "" Then
                        IsEmpty = False
                        Exit For
                    End If
                Next
                If IsEmpty Then
                    If IsNothing(ArrTeach) Then
                        ReDim ArrTeach(0)
                    Else
                        ReDim Preserve ArrTeach(ArrTeach.Length)
                    End If
                    ArrTeach(ArrTeach.Length - 1) = dgvTeacherSup("ΟΝΟΜΑΤΕΠΩΝΥΜΟ", r).Value
                End If
            Next

            ' Rows are removed by name only after the scan, so removals do not shift the row
            ' indexes the scan used. Each listed name removes the first row still carrying it. Two
            ' empty rows sharing a name are listed twice, so both get removed.
            If ArrTeach IsNot Nothing Then
                For c As Integer = 0 To ArrTeach.Length - 1
                    For r As Integer = 0 To dgvTeacherSup.RowCount
                        If dgvTeacherSup("ΟΝΟΜΑΤΕΠΩΝΥΜΟ", r).Value = ArrTeach(c) Then
                            dgvTeacherSup.Rows.RemoveAt(r)
                            Exit For
                        End If
                    Next
                Next
            End If

            SupidxGR = 0

        End If
    End Sub

End Class
