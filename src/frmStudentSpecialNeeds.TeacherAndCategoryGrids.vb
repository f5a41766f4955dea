' Partial class of the special-needs students form that fills its grids: a teacher list, the
' special-needs students taught by the selected teacher, the current user's own students, and one
' grid per category tab. Each grid is bound to a DataTable returned by RunSqlAccessR, and its ID
' column is hidden. Rows are then put in bold when a second query matches them on AM. Tab
' visibility decides which grid the shared handlers work on. Selecting a teacher in dgvTeachers
' reloads the per-teacher grid, and double-clicking a row opens that record by its
' tblSpecialNeedsStudentsID.
Partial Public Class frmStudentSpecialNeeds
    Inherits Form

#Region "Φόρτωση δεδομένων"

#Region "Καθηγητές"

    'Load Special Needs Students Per Teacher
    Private Sub dgvTeachers_SelectionChanged(sender As Object, e As EventArgs) Handles dgvTeachers.SelectionChanged
        Me.Cursor = Cursors.WaitCursor

        Dim dt As DataTable
        Dim TeacherName As String = ""
        lblTeacherName.Text = ""
        ' With no current row, TeacherName stays empty and the empty name is still passed to the
        ' query, so the grid is rebound rather than left showing the previous teacher.
        If Not IsNothing(dgvTeachers.CurrentRow) Then
            TeacherName = dgvTeachers.CurrentRow.Cells("Καθηγητής").Value
            lblTeacherName.Text = TeacherName
        End If
        dt = loadStudentsForTeacher(TeacherName)

        ' Clearing the source first makes the grid regenerate its columns from the new table.
        dgvSpecialNeedsStudents_perTeacher.DataSource = Nothing
        dgvSpecialNeedsStudents_perTeacher.DataSource = dt
        ' With no columns, Columns("tblSpecialNeedsStudentsID") would return Nothing, so hiding it
        ' is guarded.
        If dgvSpecialNeedsStudents_perTeacher.ColumnCount > 0 Then
            dgvSpecialNeedsStudents_perTeacher.Columns("tblSpecialNeedsStudentsID").Visible = False
            dgvSpecialNeedsStudents_perTeacher.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        End If

        ' Bolding has to follow the binding, because rebinding recreates the rows and drops their
        ' cell styles.
        changeStirixiStudentsToBold()

        lblTotal.Text = dgvSpecialNeedsStudents_perTeacher.RowCount
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub loadMyStudents()
        Me.Cursor = Cursors.WaitCursor
        Dim dt As DataTable

        lblMyStudentsTeacherName.Text = Melvirel.TeacherName
        ' Reuses the per-teacher query with the current user's teacher name, so this grid has the
        ' same columns as dgvSpecialNeedsStudents_perTeacher.
        dt = loadStudentsForTeacher(Melvirel.TeacherName)

        dgvMyStudents.DataSource = Nothing
        dgvMyStudents.DataSource = dt
        If dgvMyStudents.ColumnCount > 0 Then
            dgvMyStudents.Columns("tblSpecialNeedsStudentsID").Visible = False
            dgvMyStudents.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        End If

        'Εύρεση και αλλαγή σε έντονα στοιχεία του πίνακα με τους μαθητές στήριξης που διδάσκονται από τον καθηγητή
        Dim classCount As Integer = 0
        dt = getStirixiStudentsTaughtByTeacher(Melvirel.TeacherName)
        ' Bolds each row whose AM appears in the support list and counts those rows, so
        ' lblMyClassesCount shows how many listed students also fall in that second set.
        For Each row As DataGridViewRow In dgvMyStudents.Rows
            Dim AM As String = row.Cells("ΑΜ").Value
            ' The grid column is named with the Greek "ΑΜ", while the DataTable column is the
            ' Latin "AM"; the two match only by value.
            Dim dr() As DataRow = dt.Select("AM='" & AM & "'")
            If dr.Count > 0 Then
                classCount += 1
                For Each cell As DataGridViewCell In row.Cells
                    cell.Style.Font = New Font(dgvMyStudents.DefaultCellStyle.Font, FontStyle.Bold)
                Next
            End If
        Next

        lblMyStudentsTotal.Text = dgvMyStudents.RowCount
        lblMyClassesCount.Text = classCount
        Me.Cursor = Cursors.Default
    End Sub

    'Load specific teacher's students
    Private Function loadStudentsForTeacher(tn As String) As DataTable
        Dim sql As String

        ' SetA gives each student one row per main class and one per StudentChoices choice, so a
        ' student matches a teacher through any group that appears as TmSynd in that teacher's
        ' TimeTable rows ('' and '---' are skipped). DISTINCT removes repeats when several groups
        ' match. Special-needs records are matched by the numeric value of the last AM_Length
        ' characters of AM; if AM_Length were 4, AM "10123" gives RIGHT "0123", which becomes 123.
        ' The outer join on SetB uses the same suffix to return the Students row whose AM equals
        ' that number.
        sql = "  SELECT  DISTINCT tblSpecialNeedsStudentsID, Students.AM  AS ΑΜ,Students.LastName AS Επώνυμο,Students.FirstName AS Όνομα,Students.Class AS Τμήμα, [problems] AS Προβλήματα,[diefkolynseis] AS Διευκολύνσεις,[apallages] AS Απαλλαγές,[magnify] AS Μεγένθυνση FROM (SELECT  DISTINCT Students.StudentID,Students.AM,Students.LastName,Students.FirstName,Students.Guardian,Students.Class,Students.OMP,[tblSpecialNeedsStudentsID],[Sex],[ID_No],[Ar_Fak],[problems],[diefkolynseis],[apallages],[category],[magnify],[stirixi],[homeSubjects],[comments] FROM Students 
    JOIN
    (SELECT StudentID, Class FROM Students WHERE Class<>'' UNION SELECT StudentID, Choice FROM StudentChoices) AS SetA ON Students.StudentID=SetA.StudentID
    JOIN tblSpecialNeedsStudents ON CAST(RIGHT(Students.AM, " & AM_Length & ") AS BIGINT) =tblSpecialNeedsStudents.AM
    WHERE SetA.Class IN (SELECT DISTINCT TmSynd FROM TimeTable WHERE TmSynd<>'' AND TmSynd<>'---' AND TeacherName ='" & Replace(tn, "'", "''") & "')
    ) AS SetB JOIN Students ON CAST(RIGHT(SetB.AM, " & AM_Length & ") AS BIGINT) =Students.AM
      ORDER BY Τμήμα, Επώνυμο, Όνομα"


        Return RunSqlAccessR(sql, -10, 0)
    End Function

#End Region

#Region "Άλλα δεδομένα"


#End Region

#End Region

#Region "Ομάδες"
    ' Συλλογή μαθητών ανάλογα με τους καθηγητές
    Private Sub LoadSpecialNeedsStudents_perTeacher()


        Me.Cursor = Cursors.WaitCursor

        Dim sql As String
        Dim dt As DataTable

        ' Lists every teacher in TimeTable, not only those with special-needs students. The column
        ' alias "Καθηγητής" is the name the other methods read.
        sql = "SELECT DISTINCT TeacherName AS Καθηγητής FROM TimeTable ORDER BY TeacherName"

        dt = RunSqlAccessR(sql, -10, 0)
        dgvTeachers.DataSource = dt
        dgvTeachers.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        changeStirixiTeachersToBold()

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub changeStirixiTeachersToBold()
        Dim sql As String
        Dim dt As DataTable
        ' Picks teachers who teach a class containing a student whose AM is longer than AM_Length
        ' and starts with 1. Each such teacher's row is then bolded.
        sql = "SELECT DISTINCT TeacherName FROM [Students] JOIN TimeTable ON Class=TmSynd WHERE LEN(AM)>" & AM_Length & " AND LEFT(AM,1)=1 ORDER BY TeacherName"
        dt = RunSqlAccessR(sql, -10, 0)

        For Each row As DataGridViewRow In dgvTeachers.Rows
            Dim TeacherName As String = row.Cells("Καθηγητής").Value
            ' Quotes are doubled so that names containing an apostrophe still form a valid
            ' DataTable.Select filter.
            Dim dr() As DataRow = dt.Select("TeacherName='" & Replace(TeacherName, "'", "''") & "'")
            If dr.Count > 0 Then
                For Each cell As DataGridViewCell In row.Cells
                    cell.Style.Font = New Font(dgvTeachers.DefaultCellStyle.Font, FontStyle.Bold)
                Next
            End If
        Next
    End Sub

    Private Sub changeStirixiStudentsToBold()
        Dim dt As DataTable
        ' Nothing is bolded until a teacher is selected.
        If IsNothing(dgvTeachers.CurrentRow) Then
            Exit Sub
        End If
        Dim tn As String = dgvTeachers.CurrentRow.Cells("Καθηγητής").Value
        dt = getStirixiStudentsTaughtByTeacher(tn)

        For Each row As DataGridViewRow In dgvSpecialNeedsStudents_perTeacher.Rows
            Dim AM As String = row.Cells("ΑΜ").Value
            Dim dr() As DataRow = dt.Select("AM='" & AM & "'")
            If dr.Count > 0 Then
                For Each cell As DataGridViewCell In row.Cells
                    cell.Style.Font = New Font(dgvTeachers.DefaultCellStyle.Font, FontStyle.Bold)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns students whose AM is longer than AM_Length, starts with 1 and belongs to a class the
    ''' teacher teaches. Each is joined back to the Students row whose AM equals its last AM_Length
    ''' characters, so the AM returned is that shorter one. Callers compare it with the grids' ΑΜ
    ''' column.
    ''' </summary>
    Private Function getStirixiStudentsTaughtByTeacher(tn As String) As DataTable
        Dim sql As String
        sql = "SELECT Students.AM, Students.LastName, Students.FirstName, TeacherName, Class, Subject FROM (
SELECT DISTINCT AM, LastName, FirstName,TeacherName,Subject,TmSynd FROM TimeTable JOIN Students ON Class=TmSynd WHERE LEN(AM)>" & AM_Length & " AND LEFT(AM,1)=1 AND TeacherName = '" & Replace(tn, "'", "''") & "' ) AS SetA
JOIN
Students ON Students.AM=RIGHT(SetA.AM," & AM_Length & ")
ORDER BY Class, SetA.LastName, SetA.FirstName"

        ' One row per subject and class pair, so a student may appear more than once; callers only
        ' test whether any row matches.
        Return RunSqlAccessR(sql, -10, 0)
    End Function

    ''' <summary>
    ''' VisibleChanged fires on the page being hidden and on the page being shown, so this runs on
    ''' both sides of a tab switch.
    ''' </summary>
    Private Sub TabPage1_VisibleChanged(sender As Object, e As EventArgs) Handles TabPage1.VisibleChanged, TabPage2.VisibleChanged, tpOmadiki.VisibleChanged, tpAtomiki.VisibleChanged, tpAkohs.VisibleChanged, tpOrasis.VisibleChanged, tpMetagrafeis.VisibleChanged, tpMonoApallagesDieykplinseis.VisibleChanged, tpKatoikon.VisibleChanged, tpMyStudents.VisibleChanged, tpOtherCategory.VisibleChanged
        If sender.Name <> "" Then
            LoadCurrentScreen()
        End If

        'Αναγνώριση οπτατού tab
        Dim dgv As DataGridView = VisibleDgv()
        If IsNothing(dgv) Then
            Exit Sub
        End If

        Select Case dgv.Name
            Case dgvSpecialNeedsStudents.Name
            Case dgvSpecialNeedsStudents_perTeacher.Name
                mnuPrint_Axiologisi_stirixis.Visible = True
            Case dgvAkohs.Name, dgvAtomiki.Name, dgvKatoikon.Name, dgvMetagrafeis.Name, dgvMonoApallagesDiefkolinseis.Name, dgvOmadiki.Name, dgvOrasis.Name, dgvOtherCategory.Name
            Case dgvKatoikon.Name
                mnuPrint_AxiologisiMathiti_Mh_Exetazomena.Visible = True
            Case dgvMyStudents.Name

        End Select
    End Sub

    Private Sub dgv_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvSpecialNeedsStudents.CellDoubleClick, dgvSpecialNeedsStudents_perTeacher.CellDoubleClick, dgvOmadiki.CellDoubleClick, dgvAtomiki.CellDoubleClick, dgvAkohs.CellDoubleClick, dgvOrasis.CellDoubleClick, dgvMetagrafeis.CellDoubleClick, dgvMonoApallagesDiefkolinseis.CellDoubleClick, dgvKatoikon.CellDoubleClick, dgvOtherCategory.CellDoubleClick
        ' -1 is passed on when the visible grid has no current row.
        Dim id As Integer = -1
        If Not IsNothing(VisibleDgv.CurrentRow) Then
            ' Reads from whichever grid VisibleDgv reports rather than from sender.
            id = VisibleDgv.CurrentRow.Cells("tblSpecialNeedsStudentsID").Value
        End If
        EditRecord(id, "")
    End Sub
#End Region

#Region "Ειδικές κατηγορίες"
#End Region

    Private Sub LoadOtherData()
        Me.Cursor = Cursors.WaitCursor

        Dim sql As String
        Dim dt As DataTable = Nothing
        ' Each tab sets a code that the query matches with LIKE as a substring of the category
        ' column.
        Dim cat As String = ""                                      'Για να καθοριστεί η κατηγορία της ομάδας που θα εμφανιστεί
        Dim dgv As DataGridView = Nothing

        'Αναγνώριση οπτατού tab
        If tpAkohs.Visible Then
            cat = "ΑΚ"
            dgv = dgvAkohs
        End If
        If tpAtomiki.Visible Then
            cat = "ΑΤ"
            dgv = dgvAtomiki
        End If
        If tpKatoikon.Visible Then
            cat = "ΚΟ"
            dgv = dgvKatoikon
        End If
        If tpMetagrafeis.Visible Then
            cat = "ΜΕ"
            dgv = dgvMetagrafeis
        End If
        If tpMonoApallagesDieykplinseis.Visible Then
            cat = "ΑΔ"
            dgv = dgvMonoApallagesDiefkolinseis
        End If
        If tpOmadiki.Visible Then
            cat = "ΟΜ"
            dgv = dgvOmadiki
        End If
        If tpOrasis.Visible Then
            cat = "ΟΡ"
            dgv = dgvOrasis
        End If
        If tpOtherCategory.Visible Then
            cat = "ΑΛ"
            dgv = dgvOtherCategory
        End If

        ' Unlike loadStudentsForTeacher, this matches tblSpecialNeedsStudents.AM directly to
        ' Students.AM. Because of the SetA join, a student in several groups yields several rows
        ' with the same Τμήμα, which DISTINCT collapses.
        sql = "SELECT DISTINCT tblSpecialNeedsStudents.tblSpecialNeedsStudentsID, tblSpecialNeedsStudents.AM AS ΑΜ, LastName AS Επώνυμο, FirstName AS Όνομα, Students.Class AS Τμήμα, problems AS Προβλήματα, diefkolynseis AS Διευκολύνσεις,apallages AS Απαλλαγές,magnify AS Μεγένθυνση FROM Students
JOIN
(SELECT StudentID, Class FROM Students WHERE Class<>'' UNION SELECT StudentID, Choice FROM StudentChoices) AS SetA ON Students.StudentID=SetA.StudentID
JOIN tblSpecialNeedsStudents ON Students.AM=tblSpecialNeedsStudents.AM
WHERE category like '%" & cat & "%'
  ORDER BY Τμήμα, LastName, FirstName"

        dt = RunSqlAccessR(sql, -10, 0)
        dgv.DataSource = Nothing
        dgv.DataSource = dt
        If dgv.ColumnCount > 0 Then
            dgv.Columns("tblSpecialNeedsStudentsID").Visible = False
            dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        End If

        ' lblTotal is shared with the per-teacher tab and shows the count for whichever grid
        ' loaded last.
        lblTotal.Text = dgv.RowCount
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns the grid of the visible tab, checked in order, with later tabs overriding earlier
    ''' ones. Returns Nothing when none of the listed tabs is visible.
    ''' </summary>
    Private Function VisibleDgv() As DataGridView
        Dim dgv As DataGridView = Nothing
        'Αναγνώριση οπτατού tab
        If TabPage1.Visible Then
            dgv = dgvSpecialNeedsStudents
        End If
        If TabPage2.Visible Then
            dgv = dgvSpecialNeedsStudents_perTeacher
        End If
        If tpAkohs.Visible Then
            dgv = dgvAkohs
        End If
        If tpAtomiki.Visible Then
            dgv = dgvAtomiki
        End If
        If tpKatoikon.Visible Then
            dgv = dgvKatoikon
        End If
        If tpMetagrafeis.Visible Then
            dgv = dgvMetagrafeis
        End If
        If tpMonoApallagesDieykplinseis.Visible Then
            dgv = dgvMonoApallagesDiefkolinseis
        End If
        If tpOmadiki.Visible Then
            dgv = dgvOmadiki
        End If
        If tpOrasis.Visible Then
            dgv = dgvOrasis
        End If
        If tpMyStudents.Visible Then
            dgv = dgvMyStudents
        End If
        If tpOtherCategory.Visible Then
            dgv = dgvOtherCategory

        End If
        Return dgv
    End Function

    Private Sub mnuPrint_Axiologisi_stirixis_Click(sender As Object, e As EventArgs) Handles mnuPrint_Axiologisi_stirixis.Click
        fillWordDocument_Axiologisi_stirixis()
    End Sub

End Class
