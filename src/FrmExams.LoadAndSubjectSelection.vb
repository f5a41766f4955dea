' Prepares and shows the data for planning exams in one grade group (OMP). Loading first cleans
' tblExams_Students by dropping rows for missing students and exact duplicates. It may then
' rebuild tblExams_TeacherTimeTable as a copy of TimeTable whose subjects carry a class-letter
' suffix, and it fills empty student OMPs, reads room and sort settings, and strips tabs and menus
' from users without admin duties. Choosing an OMP lists its subjects in dgvSubjects and ticks the
' ones to examine. Ticking rebuilds dgvStudents with one column per ticked subject and a
' per-student total. TimeTable2Use is shared and must be settled before LoadOMPs binds cbOMPs,
' since that binding can raise the selection handler.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports excel = Microsoft.Office.Interop.Excel

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    Private Sub FrmExams_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Cursor = Cursors.WaitCursor
        DataGridViewColumnSelector()

        'Διαγράψε περιττές καταχωρήσεις Συνεξεταζόμενων
        'Delete surplus entries of co-examined
        Dim sqlExpression As String = "DELETE FROM tblExams_Students WHERE AM NOT IN (SELECT AM FROM Students)"
        ' Removes exam assignments whose AM no longer exists in Students; the returned table is
        ' not used and the variable is reused below.
        Dim tblExams_Students As DataTable = RunSqlAccessR(sqlExpression, -10, 0)

        ' Groups on all five columns and keeps groups seen more than once, so each result row
        ' describes a set of exact duplicate assignments.
        sqlExpression = "SELECT * FROM (SELECT [AM],[ExamsSubject],[facilities],[ExamRoom],[Supervisor],COUNT(*) AS cnt FROM [tblExams_Students] GROUP BY AM,ExamsSubject,facilities,ExamRoom,Supervisor) AS Set1 WHERE cnt>1"

        tblExams_Students = RunSqlAccessR(sqlExpression, -10, 0)

        If tblExams_Students.Rows.Count > 0 Then
            ' For each duplicate set the matching IDs are fetched, the first one returned is kept
            ' and the rest are deleted; with three identical rows, rows 1 and 2 of the result go
            ' and one assignment stays. The query sets no order, so the kept ID is whichever the
            ' server lists first.
            For Each dr_Duplicate As DataRow In tblExams_Students.Rows

                Dim AM As String = dr_Duplicate("AM")
                Dim ExamsSubject As String = dr_Duplicate("ExamsSubject")
                Dim facilities As String = dr_Duplicate("facilities")
                Dim ExamRoom As String = dr_Duplicate("ExamRoom")
                Dim Supervisor As String = dr_Duplicate("Supervisor")

                sqlExpression = "Select tblExams_StudentsID From tblExams_Students WHERE AM='" & Replace(AM, "'", "''") & "' AND ExamsSubject='" &
                                Replace(ExamsSubject, "'", "''") & "' AND facilities='" & Replace(facilities, "'", "''") & "' AND ExamRoom='" & Replace(ExamRoom, "'", "''") & "' AND Supervisor='" & Replace(Supervisor, "'", "''") & "'"

                Dim tblExams_Students_Duplicates As DataTable = RunSqlAccessR(sqlExpression, -10, 0)

                If tblExams_Students_Duplicates.Rows.Count > 1 Then
                    For x = 1 To tblExams_Students_Duplicates.Rows.Count - 1
                        Dim row = tblExams_Students_Duplicates.Rows(x)

                        Dim tblExams_StudentsID As Integer = row("tblExams_StudentsID")

                        sqlExpression = "DELETE FROM tblExams_Students WHERE tblExams_StudentsID=" & tblExams_StudentsID
                        RunSqlAccessR(sqlExpression, -10, 0)
                    Next
                End If
            Next
        End If

        ' type U restricts the match to a user table; an existing working copy is dropped so that
        ' it is rebuilt fresh on every load.
        sqlExpression = "Select * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[tblExams_TeacherTimeTable]') AND TYPE IN (N'U')"
        Dim tblExams_TeacherTimeTable As DataTable = RunSqlAccessR(sqlExpression, -10, 0)
        If tblExams_TeacherTimeTable.Rows.Count > 0 Then
            sqlExpression = "DROP TABLE tblExams_TeacherTimeTable"
            RunSqlAccessR(sqlExpression, -10, 0)
        End If
        ' Only the SchoolType field of the first row returned by DecideOrario is used here.
        sqlExpression = "EXEC DecideOrario"
        Dim tbl_ΕΠΕΛ As DataTable = RunSqlAccessR(sqlExpression, -10, 0)
        ' Checks whether TimeTable already holds any of these three orientation subjects with a
        ' grade suffix.
        Dim sqlEx As String = "SELECT [Subject] FROM [TimeTable] WHERE Subject='Φυσική Προσ (Α)' OR Subject='Μαθηματικά Προσ (Α)' OR Subject='Οικονομικά Προσ (Α)' "
        Dim tblTT As DataTable = RunSqlAccessR(sqlEx, -10, 0)

        ' With SchoolType 2 and none of those suffixed subjects present, the timetable is copied
        ' and each lesson whose TmSynd matches a student's class or choice gets the first letter
        ' of that student's class appended, e.g. "Φυσική" for class "Α1" becomes "Φυσική (Α)",
        ' matching names like those in the suggestion list further down.
        If tbl_ΕΠΕΛ.Rows(0)("SchoolType") = 2 And tblTT.Rows.Count = 0 Then
            sqlExpression = "SELECT * INTO tblExams_TeacherTimeTable FROM TimeTable"
            RunSqlAccessR(sqlExpression, -10, 0)

            'Ενημέρωση ονόματος στις αποθηκευμένες ωρολογιακές ώρες ώστε να απεικονίζουν την Ομάδα Προσανατολισμού
            'update in timetable the subjects so as to show the respective OMP
            sqlExpression = "UPDATE tblExams_TeacherTimeTable
SET Subject = K.C
FROM  tblExams_TeacherTimeTable Inner Join(
SELECT TimeTableID, Subject + ' (' + LEFT(Class,1) + ')' AS C

  FROM tblExams_TeacherTimeTable
  JOIN Students ON TmSynd=Class
  WHERE TmSynd<>'' AND LEN(AM)<=" & AM_Length & "

  UNION
  SELECT TimeTableID, Subject + ' (' + LEFT(Class,1) + ')' AS C
  FROM tblExams_TeacherTimeTable
  JOIN StudentChoices ON TmSynd=Choice
  JOIN Students ON StudentChoices.StudentID=Students.StudentID
  WHERE TmSynd<>'' ) K
  ON tblExams_TeacherTimeTable.TimeTableID=K.TimeTableID"

            RunSqlAccessR(sqlExpression, -10, 0)

            ' Later subject and student queries read from the table named here, so they see the
            ' suffixed subject names.
            TimeTable2Use = "tblExams_TeacherTimeTable"
        End If

        ' Fills empty OMPs with the first letter of the student's class, e.g. class "Β2" gives OMP
        ' "Β"; students without a class, with a longer AM, or with AM equal to AM_Kanenas are
        ' skipped.
        sqlExpression = "  UPDATE Students SET OMP = K.C FROM  Students Inner Join(SELECT StudentID, LEFT(Class,1) AS C FROM Students WHERE Class<>'' AND LEN(AM)<=" & AM_Length & " AND AM<>" & AM_Kanenas & " AND OMP='') K ON Students.StudentID=K.StudentID"
        RunSqlAccessR(sqlExpression, -10, 0)

        Dim tblOMP As DataTable
        ' A one-letter OMP is one filled from a class letter, so its students need the suffixed
        ' timetable as well.
        sqlExpression = "SELECT OMP FROM Students WHERE LEN(OMP)=1"
        tblOMP = RunSqlAccessR(sqlExpression, -10, 0)
        If tblOMP.Rows.Count > 0 Then
            sqlExpression = "Select * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[tblExams_TeacherTimeTable]') AND TYPE IN (N'U')"
            Dim tblExams_TeacherTimeTable2 As DataTable = RunSqlAccessR(sqlExpression, -10, 0)
            ' The copy is made only if the first branch did not already create it.
            If tblExams_TeacherTimeTable2.Rows.Count = 0 Then
                sqlExpression = "SELECT * INTO tblExams_TeacherTimeTable FROM TimeTable"
                RunSqlAccessR(sqlExpression, -10, 0)
            End If

            'Ενημέρωση ονόματος στις αποθηκευμένες ωρολογιακές ώρες ώστε να απεικονίζουν την Ομάδα Προσανατολισμού
            'update in timetable the subjects so as to show the respective OMP
            sqlExpression = "UPDATE tblExams_TeacherTimeTable
SET Subject = K.C
FROM  tblExams_TeacherTimeTable Inner Join(
SELECT TimeTableID, Subject + ' (' + LEFT(Class,1) + ')' AS C

  FROM tblExams_TeacherTimeTable
  JOIN Students ON TmSynd=Class
  WHERE TmSynd<>'' AND LEN(AM)<=" & AM_Length & " AND LEN(OMP)=1

  UNION
  SELECT TimeTableID, Subject + ' (' + LEFT(Class,1) + ')' AS C
  FROM tblExams_TeacherTimeTable
  JOIN StudentChoices ON TmSynd=Choice
  JOIN Students ON StudentChoices.StudentID=Students.StudentID
  WHERE TmSynd<>'' AND LEN(OMP)=1) K
  ON tblExams_TeacherTimeTable.TimeTableID=K.TimeTableID"

            ' The rename runs only when the table was created just above; running it after the
            ' first branch would append a second suffix, turning "Φυσική (Α)" into "Φυσική (Α)
            ' (Α)".
            If tblExams_TeacherTimeTable2.Rows.Count = 0 Then RunSqlAccessR(sqlExpression, -10, 0)

            TimeTable2Use = "tblExams_TeacherTimeTable"
        End If

        Dim tblsettings As DataTable

        ' Room_Vacancies takes the saved maximum per room, and facilities_Room_Vacancies is capped
        ' by it: with 15 and 12 it becomes 12. A missing row or NULL leaves both as they were.
        sqlExpression = "SELECT MaxStPerRoom_Exams FROM Settings"
        tblsettings = RunSqlAccessR(sqlExpression, -10, 0)
        If tblsettings.Rows.Count > 0 Then
            If Not IsDBNull(tblsettings.Rows(0)("MaxStPerRoom_Exams")) Then
                Room_Vacancies = tblsettings.Rows(0)("MaxStPerRoom_Exams")
                If facilities_Room_Vacancies > Room_Vacancies Then facilities_Room_Vacancies = Room_Vacancies
            End If
        End If

        ' sort_mode keeps its prior value when Settings has no row or the field is NULL.
        sqlExpression = "SELECT ExamsStudentSortMode FROM Settings"
        tblsettings = RunSqlAccessR(sqlExpression, -10, 0)
        If tblsettings.Rows.Count > 0 Then
            If Not IsDBNull(tblsettings.Rows(0)("ExamsStudentSortMode")) Then

                sort_mode = tblsettings.Rows(0)("ExamsStudentSortMode")

            End If
        End If

        'Έλεγχος αν ο χρήστης είναι Διαχειριστής
        'Check if user is Administrator
        sqlExpression = "SELECT * FROM tblExtraDuties WHERE dtApproved = 1 And dtTeacherName='" & Replace(TeacherName, "'", "''") & "';"

        ' Loads the current teacher's approved extra duties; they are read only when the user
        ' privilege level is not 0.
        Dim tblExtraDuties As DataTable = RunSqlAccessR(sqlExpression, -10, 0)

        ' A privilege level of 0 shows everything; any other level shows the admin parts only when
        ' the duty types include 9 or 1.
        Dim nUserPrivilages = UserPrivilages()
        Dim AdministratorShow As Boolean = True
        If nUserPrivilages <> 0 Then
            AdministratorShow = False
            If tblExtraDuties.Rows.Count > 0 Then
                ' Distinct avoids rechecking repeated duty types; the loop only ever raises the
                ' flag, never clears it.
                Dim dutyTypes = From dt In tblExtraDuties Select dt("dtType")
                For Each dutyType As Integer In dutyTypes.Distinct
                    If dutyType = 9 Or dutyType = 1 Then AdministratorShow = True 'Αν είναι Διαχειριστής ή Προϊστάμενος ΔΕ
                Next
            End If
        End If

        If AdministratorShow = False Then

            mnuExams.Visible = False
            mnuExams_BackUp.Visible = False

            ' TabPage8 and TabPage21 always stay. Handlers are detached before each page is
            ' removed so that the removed pages no longer raise them.
            ' A copy is walked, because the pages are removed inside the loop.
            For Each tp As TabPage In TabControl1.TabPages.Cast(Of TabPage).ToList()
                Dim ButtonsList As New List(Of String) From {"TabPage8", "TabPage21"} 'Δες checkedList10_Itemcheck αναφορικά με το αν κρύβονται tab
                If Not ButtonsList.Contains(tp.Name) Then
                    RemoveHandler tp.VisibleChanged, AddressOf TabPage2_VisibleChanged
                    RemoveHandler tp.VisibleChanged, AddressOf TabPage3_VisibleChanged
                    RemoveHandler tp.VisibleChanged, AddressOf TabPage4_VisibleChanged
                    RemoveHandler tp.VisibleChanged, AddressOf TabPage6_VisibleChanged
                    RemoveHandler tp.VisibleChanged, AddressOf TabPage7_VisibleChanged
                    ' This handler is on the grid, not on the page, so it is detached when the
                    ' first page is removed; later RemoveHandler calls for it have no effect.
                    RemoveHandler dgvExamDates.SelectionChanged, AddressOf DgvExamDates_SelectionChanged

                    TabControl1.TabPages.Remove(tp)
                End If
            Next

        End If

        ' Runs last, so the timetable choice and settings above are in place before binding cbOMPs
        ' can trigger the subject listing.
        LoadOMPs()

        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Fills empty OMPs, then binds the distinct OMP values to cbOMPs. Rows whose OMP is NULL drop
    ''' out as well, because a comparison with NULL is never true.
    ''' </summary>
    Private Sub LoadOMPs()

        Dim sqlExpression As String = "  UPDATE Students SET OMP = K.C FROM  Students Inner Join(SELECT StudentID, LEFT(Class,1) AS C FROM Students WHERE Class<>'' AND LEN(AM)<=" & AM_Length & " AND AM<>" & AM_Kanenas & " AND OMP='') K ON Students.StudentID=K.StudentID"
        RunSqlAccessR(sqlExpression, -10, 0)
        sqlExpression = "SELECT distinct(OMP) AS OMP FROM Students WHERE OMP<>'NULL'"
        Dim tblOMP As DataTable = RunSqlAccessR(sqlExpression, -10, 0)

        ' When the only OMP found is the empty string, the fill is retried with a fixed AM length
        ' limit of 4 and without the AM_Kanenas exclusion, and the list is read again. An empty
        ' result skips this, since AndAlso stops before Rows(0).
        If tblOMP.Rows.Count = 1 AndAlso tblOMP.Rows(0)("OMP") = "" Then

            sqlExpression = "  UPDATE Students SET OMP = K.C FROM  Students Inner Join(SELECT StudentID, LEFT(Class,1) AS C FROM Students WHERE Class<>'' AND LEN(AM)<=4 AND OMP='') K ON Students.StudentID=K.StudentID"
            RunSqlAccessR(sqlExpression, -10, 0)
            sqlExpression = "SELECT distinct(OMP) AS OMP FROM Students WHERE OMP<>'NULL'"
            tblOMP = RunSqlAccessR(sqlExpression, -10, 0)

        End If

        ' DataSource is set before DisplayMember, so the combo shows the OMP column of the bound
        ' table.
        cbOMPs.DataSource = tblOMP
        cbOMPs.DisplayMember = "OMP"
    End Sub

    ''' <summary>
    ''' Lists the subjects taught to the chosen OMP and ticks those to examine, from the saved
    ''' selection or, when none is saved, from period counts and a built-in suggestion list.
    ''' </summary>
    Private Sub CbOMPs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbOMPs.SelectedIndexChanged
        Cursor = Cursors.WaitCursor
        ' This text stands unless nothing is saved for the OMP, in which case it is replaced
        ' below.
        Label2.Text = "Τα εξεταζόμενα επιλέγηκαν από αποθήκευση."
        Dim sqlExpression As String
        Dim tblData As DataTable
        Dim current_OMP As String = cbOMPs.Text
        ' Each student's TmSynd values are their choices plus their class. Joined to the timetable
        ' and grouped by student and subject, the count gives that student's periods in the
        ' subject. DISTINCT merges students with equal counts, so a subject is listed twice only
        ' when students have different counts, e.g. 3 and 4 periods.
        sqlExpression = "SELECT distinct Subject AS Μάθημα,   count(studentid) AS Περίοδοι
        FROM " & TimeTable2Use & " join ( 
        SELECT [Choice] AS TmSynd, Studentid
          FROM StudentChoices
          where Studentid IN (SELECT StudentID

          FROM [Students]
          WHERE OMP='" & Replace(current_OMP, "'", "''") & "')
          UNION
          SELECT Class AS TmSynd, Studentid
          FROM [Students]
          WHERE OMP='" & Replace(current_OMP, "'", "''") & "'  And AM<>" & AM_Kanenas & ") A on a.TmSynd=" & TimeTable2Use & ".TmSynd
          group by StudentID, Subject"

        tblData = RunSqlAccessR(sqlExpression, -10, 0)
        ' The extra boolean column is the editable tick box; binding a new table also drops the
        ' ticks of the previous OMP.
        tblData.Columns.Add("Εξετάσεις", Type.GetType("System.Boolean"))
        dgvSubjects.DataSource = tblData 'this is from table Students

        ' Every column except the tick box is read-only; the tick box gets a minimum width instead
        ' of auto-sizing.
        For Each column As DataGridViewColumn In dgvSubjects.Columns
            If column.Name <> "Εξετάσεις" Then
                column.ReadOnly = True
                column.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            End If
            If column.Name = "Εξετάσεις" Then column.MinimumWidth = 80
        Next
        dgvSubjects.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

        ' The saved exam subjects for this OMP; they are also used for ticking after the
        ' suggestion block.
        sqlExpression = "SELECT ExamsSubject, StartTime, EndTime FROM tblExams_Subjects WHERE ExamsSubjectOMP='" & Replace(current_OMP, "'", "''") & "'"
        tblData = RunSqlAccessR(sqlExpression, -10, 0)

        If tblData.Rows.Count = 0 Then
            Label2.Text = "Τα εξεταζόμενα επιλέγηκαν αυτόματα."
            ' Built-in list of suggested exam subjects per OMP name. A row is used only when both
            ' its OMP and subject equal the current combo text and the grid subject.
            Dim tblExamsSuggestion = New DataTable
            tblExamsSuggestion.Columns.Add("OMP", Type.GetType("System.String"))
            tblExamsSuggestion.Columns.Add("Subject", Type.GetType("System.String"))
            tblExamsSuggestion.Columns.Add("Separate", Type.GetType("System.Boolean"))

            Dim drExamsSuggestion As DataRow

            drExamsSuggestion = tblExamsSuggestion.NewRow
            drExamsSuggestion("OMP") = "Α ΟΜΠ 1"
            drExamsSuggestion("Subject") = "Νέα Ελληνικά (Α)"
            drExamsSuggestion("Separate") = "False"
            tblExamsSuggestion.Rows.Add(drExamsSuggestion)

            drExamsSuggestion = tblExamsSuggestion.NewRow
            drExamsSuggestion("OMP") = "Α ΟΜΠ 1"
            drExamsSuggestion("Subject") = "Μαθηματικά (Α)"
            drExamsSuggestion("Separate") = "False"
            tblExamsSuggestion.Rows.Add(drExamsSuggestion)

            drExamsSuggestion = tblExamsSuggestion.NewRow
            drExamsSuggestion("OMP") = "Α ΟΜΠ 1"
            drExamsSuggestion("Subject") = "Αρχαία Προσ (Α)"
            drExamsSuggestion("Separate") = "True"
            tblExamsSuggestion.Rows.Add(drExamsSuggestion)

            drExamsSuggestion = tblExamsSuggestion.NewRow
            drExamsSuggestion("OMP") = "Α ΟΜΠ 1"
            drExamsSuggestion("Subject") = "Ιστορία Προσ (Α)"
            drExamsSuggestion("Separate") = "False"
            tblExamsSuggestion.Rows.Add(drExamsSuggestion)

            drExamsSuggestion = tblExamsSuggestion.NewRow
            drExamsSuggestion("OMP") = "Α ΟΜΠ 2"
            drExamsSuggestion("Subject") = "Νέα Ελληνικά (Α)"
            drExamsSuggestion("Separate") = "False"
            tblExamsSuggestion.Rows.Add(drExamsSuggestion)

            drExamsSuggestion = tblExamsSuggestion.NewRow
            drExamsSuggestion("OMP") = "Α ΟΜΠ 2"
            drExamsSuggestion("Subject") = "Μαθηματικά Προσ (Α)"
            drExamsSuggestion("Separate") = "False"
            tblExamsSuggestion.Rows.Add(drExamsSuggestion)

            drExamsSuggestion = tblExamsSuggestion.NewRow
            drExamsSuggestion("OMP") = "Α ΟΜΠ 2"
            drExamsSuggestion("Subject") = "Φυσική Προσ (Α)"
            drExamsSuggestion("Separate") = "False"
            tblExamsSuggestion.Rows.Add(drExamsSuggestion)

            drExamsSuggestion = tblExamsSuggestion.NewRow
            drExamsSuggestion("OMP") = "Α ΟΜΠ 2"
            drExamsSuggestion("Subject") = "Βιολογία (Α)"
            drExamsSuggestion("Separate") = "False"
            tblExamsSuggestion.Rows.Add(drExamsSuggestion)

            drExamsSuggestion = tblExamsSuggestion.NewRow
            drExamsSuggestion("OMP") = "Α ΟΜΠ 2"
            drExamsSuggestion("Subject") = "Χημεία (Α)"
            drExamsSuggestion("Separate") = "False"
            tblExamsSuggestion.Rows.Add(drExamsSuggestion)

            drExamsSuggestion = tblExamsSuggestion.NewRow
            drExamsSuggestion("OMP") = "Α ΟΜΠ 3"
            drExamsSuggestion("Subject") = "Νέα Ελληνικά (Α)"
            drExamsSuggestion("Separate") = "False"
            tblExamsSuggestion.Rows.Add(drExamsSuggestion)

            drExamsSuggestion = tblExamsSuggestion.NewRow
            drExamsSuggestion("OMP") = "Α ΟΜΠ 3"
            drExamsSuggestion("Subject") = "Μαθηματικά Προσ (Α)"
            drExamsSuggestion("Separate") = "False"
            tblExamsSuggestion.Rows.Add(drExamsSuggestion)

            drExamsSuggestion = tblExamsSuggestion.NewRow
            drExamsSuggestion("OMP") = "Α ΟΜΠ 3"
            drExamsSuggestion("Subject") = "Οικονομικά Προσ (Α)"
            drExamsSuggestion("Separate") = "False"
            tblExamsSuggestion.Rows.Add(drExamsSuggestion)
            'ΙΣΤΟΡΙΑ
            drExamsSuggestion = tblExamsSuggestion.NewRow
            drExamsSuggestion("OMP") = "Α ΟΜΠ 3"
            drExamsSuggestion("Subject") = "Ιστορία (Α)"
            drExamsSuggestion("Separate") = "False"
            tblExamsSuggestion.Rows.Add(drExamsSuggestion)

            drExamsSuggestion = tblExamsSuggestion.NewRow
            drExamsSuggestion("OMP") = "Α ΟΜΠ 4"
            drExamsSuggestion("Subject") = "Νέα Ελληνικά (Α)"
            drExamsSuggestion("Separate") = "False"
            tblExamsSuggestion.Rows.Add(drExamsSuggestion)

            drExamsSuggestion = tblExamsSuggestion.NewRow
            drExamsSuggestion("OMP") = "Α ΟΜΠ 4"
            drExamsSuggestion("Subject") = "Μαθηματικά (Α)"
            drExamsSuggestion("Separate") = "False"
            tblExamsSuggestion.Rows.Add(drExamsSuggestion)

            drExamsSuggestion = tblExamsSuggestion.NewRow
            drExamsSuggestion("OMP") = "Α ΟΜΠ 4"
            drExamsSuggestion("Subject") = "Οικονομικά Προσ (Α)"
            drExamsSuggestion("Separate") = "False"
            tblExamsSuggestion.Rows.Add(drExamsSuggestion)

            drExamsSuggestion = tblExamsSuggestion.NewRow
            drExamsSuggestion("OMP") = "Α ΟΜΠ 4"
            drExamsSuggestion("Subject") = "Αγγλικά Προσ (Α)"
            drExamsSuggestion("Separate") = "True"
            tblExamsSuggestion.Rows.Add(drExamsSuggestion)

            ' A subject with at least 4 periods is ticked outright; otherwise it is ticked only if
            ' it is in the suggestion list, e.g. "Χημεία (Α)" with 2 periods under "Α ΟΜΠ 2".
            For Each row As DataGridViewRow In dgvSubjects.Rows
                If row.Cells("Περίοδοι").Value >= 4 Then
                    row.Cells("Εξετάσεις").Value = True
                Else
                    Dim rowsSuggestion = tblExamsSuggestion.Select("OMP='" & Replace(cbOMPs.Text, "'", "''") & "' AND Subject='" & Replace(Convert.ToString(row.Cells("Μάθημα").Value), "'", "''") & "'")
                    If rowsSuggestion.Length > 0 Then
                        row.Cells("Εξετάσεις").Value = True

                    End If
                End If
            Next


        End If

        ' Ticks each subject found among the saved ones; when nothing was saved the table is empty
        ' and this adds no ticks. Ticks are only added here, never cleared.
        For Each row As DataGridViewRow In dgvSubjects.Rows

            Dim str_Subject As String = row.Cells("Μάθημα").Value
            Dim Subject_Selected As Boolean = False
            For Each r1 As DataRow In tblData.Rows
                If r1("ExamsSubject") = str_Subject Then
                    Subject_Selected = True
                End If
            Next
            If Subject_Selected Then
                row.Cells("Εξετάσεις").Value = True
            End If
        Next

        ' Rebuilds the student grid at once; the handler reads neither sender nor e, so passing
        ' Nothing is enough.
        DgvSubjects_CellContentClick(Nothing, Nothing)

        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Rebuilds dgvStudents for the chosen OMP: one row per student, one column per ticked subject,
    ''' and a count of subjects per student.
    ''' </summary>
    Private Sub DgvSubjects_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvSubjects.CellContentClick
        Cursor = Cursors.WaitCursor

        Dim sqlExpression As String
        Dim tblData As System.Data.DataTable
        Dim current_OMP As String = cbOMPs.Text

        ' Column order matters below: StudentID, AM, LastName, FirstName and Class take indexes 0
        ' to 4, and the added Σύνολο takes index 5.
        sqlExpression = "SELECT StudentID, AM, LastName, FirstName, Class FROM Students WHERE OMP='" & Replace(current_OMP, "'", "''") & "'  And AM<>" & AM_Kanenas & " ORDER BY Class, LastName, FirstName"
        tblData = RunSqlAccessR(sqlExpression, -10, 0)
        tblData.Columns.Add("Σύνολο", Type.GetType("System.Int32"))
        ' The key lets Merge match incoming rows to existing students by StudentID, so each
        ' subject query adds a column beside the same student instead of new rows.
        tblData.PrimaryKey = New DataColumn() {tblData.Columns("StudentID")}
        dgvStudents.DataSource = tblData

        Dim i = 1
        For Each row As DataGridViewRow In dgvSubjects.Rows
            ' EditedFormattedValue is read so that a tick box just clicked, and not yet committed
            ' to the cell, already counts.
            If Not IsDBNull(row.Cells("Εξετάσεις").EditedFormattedValue) AndAlso row.Cells("Εξετάσεις").EditedFormattedValue Then
                ' Each ticked subject adds a column named Μάθημα1, Μάθημα2 and so on, numbered by
                ' ticked subjects only; a student gets the subject name there if any of their
                ' class or choices is taught it.
                sqlExpression = "SELECT distinct Subject AS Μάθημα" & i & ", StudentID
                    FROM " & TimeTable2Use & " join ( 
                    SELECT [Choice] AS TmSynd, Studentid
                      FROM [StudentChoices]
                      where Studentid IN (SELECT StudentID

                      FROM [Students]
                      WHERE OMP='" & Replace(current_OMP, "'", "''") & "')
                      UNION
                      SELECT Class AS TmSynd, Studentid
                      FROM [Students]
                      WHERE OMP='" & Replace(current_OMP, "'", "''") & "') A on a.TmSynd=" & TimeTable2Use & ".TmSynd
                      WHERE Subject IN ('" & Replace(Convert.ToString(row.Cells("Μάθημα").Value), "'", "''") & "')
                      group by StudentID, Subject"
                tblData.Merge(RunSqlAccessR(sqlExpression, -10, 0))
                ' Mono's grid adds no column for one merged into its bound table, so it is bound anew.
                dgvStudents.DataSource = Nothing
                dgvStudents.DataSource = tblData
                i += 1
            End If
        Next

        Call RemovedgvStudentsEmptyCells()

        ' Subject columns start at index 6, right after Σύνολο at index 5.
        Dim startColPosition As Integer = 6
        dgvStudents.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        ' Counts the filled subject cells of each student into Σύνολο; with Μάθημα1 and Μάθημα3
        ' filled, the first hit turns DBNull into 1 and the second makes it 2. A DBNull cell gives
        ' an empty string from ToString, so it is not counted.
        For cols As Integer = startColPosition To dgvStudents.ColumnCount - 1
            For rows As Integer = 0 To dgvStudents.RowCount - 1
                If dgvStudents(cols, rows).Value.ToString <> "" Then
                    dgvStudents(5, rows).Value = If(IsDBNull(dgvStudents(5, rows).Value), 1, dgvStudents(5, rows).Value + 1)
                End If
            Next
        Next

        dgvStudents.Columns("StudentID").Visible = False

        addColours2dgvSubjects()

        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Colours each subject row white, or light green when its tick box is set.
    ''' </summary>
    Private Sub addColours2dgvSubjects()
        For Each row As DataGridViewRow In dgvSubjects.Rows
            For Each cell As DataGridViewCell In row.Cells

                ' The row is reset to white once per cell, so the green set below survives only
                ' when Εξετάσεις is the last column; a column after it would reset the row to
                ' white again.
                For Each cell2 As DataGridViewCell In row.Cells 'This loop is for color

                    cell2.Style.BackColor = Color.White
                Next


                If cell.OwningColumn.Name = "Εξετάσεις" Then
                    ' As in the student rebuild, the edited value is read so that an uncommitted
                    ' click shows at once.
                    If Not IsDBNull(cell.EditedFormattedValue) AndAlso cell.EditedFormattedValue Then

                        For Each cell2 As DataGridViewCell In row.Cells 'This loop is for color

                            cell2.Style.BackColor = Color.LightGreen
                        Next
                    End If
                End If
            Next
        Next
    End Sub

End Class
