' Builds one of three read-only reports on the exam tables from the value picked in cbOtherInfo,
' shows it in dgvOtherInfo and lets the grid be exported. The selection handler assembles the SQL
' text for the chosen report in SQLstring, runs it through RunSqlAccessR, binds the returned
' DataTable to the grid and stretches its columns to fit. An empty SQLstring tells the handler
' that no query is to run, and the grid is then left unbound. The export button reads the same
' grid, so it always exports whichever report was loaded last.
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports Ξενόγλωσσο

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs on each change of the combo box selection. It rebuilds the whole report from the
    ''' database each time rather than filtering rows already loaded, so any change to the tables
    ''' shows up on the next selection.
    ''' </summary>
    Private Sub cbOtherInfo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbOtherInfo.SelectedIndexChanged
        ' The wait cursor stays until the query has run and the grid is bound, and the default
        ' cursor is set back at the end of the method.
        Me.Cursor = Cursors.WaitCursor
        ' An empty string marks "no report to run". It stays empty when the value matches no Case,
        ' or when the user declines the slow report in Case 1.
        Dim SQLstring As String = ""

        ' Unbinding first means the old report is not left on screen while the new query runs, or
        ' if no new query is built.
        dgvOtherInfo.DataSource = Nothing

        Dim dt As DataTable

        ' SelectedValue is an Object and is compared with the integer Case values by late binding.
        ' A value other than 0, 1 or 2 falls through and leaves SQLstring empty.
        Select Case cbOtherInfo.SelectedValue
            ' Lists one row per student in tblExams_Students, leaving out rows whose facilities is
            ' 1, with that student's exam subjects spread across numbered columns.
            Case 0 'ΠΑΡΟΥΣΙΑΣΕΙΣ ΜΑΘΗΤΩΝ
                ' The report always has at least one subject column, even when the table is empty
                ' or the count query gives NULL.
                Dim MaxSubjects As Integer = 1
                ' Counts the rows each AM has with facilities<>1, then takes the largest count.
                ' That number is how many subject columns the main query needs so that no
                ' student's subjects are cut off.
                Dim SQL As String = "SELECT MAX(COUNT_AM) AS MAX_SUBJECTS FROM (SELECT [AM], COUNT(AM) AS COUNT_AM FROM [tblExams_Students] WHERE facilities<>1 GROUP BY AM) AS Set01"
                Dim dt1 As DataTable = RunSqlAccessR(SQL, -10, 0)
                ' An empty result or a NULL maximum, as when no rows pass the filter, leaves
                ' MaxSubjects at 1.
                If dt1.Rows.Count > 0 Then
                    If Not IsDBNull(dt1.Rows(0).Item("MAX_SUBJECTS")) Then
                        ' Values of 0 or 1 are skipped, so MaxSubjects only changes when some
                        ' student has two or more subjects.
                        If dt1.Rows(0).Item("MAX_SUBJECTS") > 1 Then
                            MaxSubjects = CInt(dt1.Rows(0).Item("MAX_SUBJECTS"))
                        End If
                    End If
                End If
                ' DISTINCT folds each student's several m_set rows into one, because every added
                ' subject column depends only on m_set.AM and so is the same on all of that
                ' student's rows.
                SQLstring = "SELECT DISTINCT m_set.[AM] AS ΑΜ, LastName AS Επώνυμο, FirstName AS Όνομα, Class AS Τμήμα "
                ' One correlated subquery is added per column, numbered from 0 in the SQL and from
                ' 1 in the column name. For example, with MaxSubjects = 3 this yields Μάθημα1,
                ' Μάθημα2 and Μάθημα3.
                For index As Integer = 0 To MaxSubjects - 1
                    ' The subquery sorts the student's subjects by name, skips index of them and
                    ' takes the next one, so column index+1 holds the student's (index+1)-th
                    ' subject alphabetically. A student with fewer subjects than MaxSubjects gets
                    ' NULL in the remaining columns. The facilities<>1 filter is repeated here so
                    ' that the columns agree with the count found above.
                    SQLstring &= ",(SELECT ExamsSubject FROM tblExams_Students AS Set" & index & " WHERE Set" & index & ".AM=m_set.AM AND Set" & index & ".facilities<>1 ORDER BY ExamsSubject OFFSET " & index & " ROWS FETCH NEXT 1 ROWS ONLY) AS Μάθημα" & (index + 1) & " "
                Next
                ' The inner JOIN to Students drops any exam row whose AM has no Students record.
                ' The ORDER BY sorts the list by class and then by name.
                SQLstring &= "FROM [tblExams_Students] AS m_set JOIN Students ON m_set.AM=Students.AM WHERE m_set.facilities<>1 ORDER BY Class, LastName, FirstName"
            ' Lists, for each teacher in the timetable table named by TimeTable2Use, up to seven
            ' examined subjects, each paired with a student count.
            Case 1 'ΜΕΓΑΛΗΤΕΡΟΣ ΑΡΙΘΜΟΣ ΜΑΘΗΜΑΤΩΝ ΑΝΑ ΕΚΠΑΙΔΕΥΤΙΚΟ
                Dim MyResult As MsgBoxResult
                ' Asks before running, because the query below evaluates fourteen correlated
                ' subqueries, each rebuilding the same union, for every teacher row. Answering No
                ' leaves SQLstring empty, so the grid stays cleared.
                MyResult = MsgBox("Η διαδικασία ανάκτησης των πληροφοριών ενδέχεται να διαρκέσει περισσότερο από 1 λεπτό." & vbNewLine & "Σίγουρα θέλετε να προχωρήσετε με την ανάκτηση των πληροφοριών;", vbYesNo, "Αργή διαδικασία")

                If MyResult = vbYes Then
                    ' The outer SELECT keeps only teacher columns and the correlated subjects.
                    ' DISTINCT therefore folds a teacher's per-subject groups from the outer GROUP
                    ' BY into one row per userPMP, name and specialty.
                    SQLstring = "SELECT DISTINCT userPMP AS ΠΜΠ, TeacherName AS Ονοματεπώνυμο, userSpecialty AS Ειδικότητα" & vbNewLine
                    ' Each pair of subqueries rebuilds the union of students reached through their
                    ' Class and through StudentChoices, using inner joins so that only subjects
                    ' with a matching tblExams_Students row count. It keeps the teacher whose
                    ' userPMP equals Set1.userPMP, groups by subject and takes the row at OFFSET n
                    ' of the name-sorted list. The first subquery of the pair returns the subject;
                    ' the second returns COUNT(*), the number of union rows in that group. For
                    ' example, a teacher with examined subjects A and B gets A and its count in
                    ' columns 1, B and its count in columns 2, and NULL in columns 3 to 7. A
                    ' teacher whose userPMP is NULL from the LEFT JOINs matches nothing in the
                    ' equality, so all fourteen columns come back NULL. The outer Set1 uses LEFT
                    ' JOINs throughout, so timetable teachers with no examined students still get
                    ' a row.
                    SQLstring &= vbNewLine &
",(SELECT Subject FROM (
SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN Students ON Students.Class=TmSynd
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  UNION
  SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN StudentChoices ON Choice=TmSynd
  JOIN Students ON Students.StudentID=StudentChoices.StudentID
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  ) AS Set10 WHERE Set10.userPMP=Set1.userPMP 

  GROUP BY TeacherName,Subject,userPMP, userSpecialty 
  ORDER BY Subject OFFSET 0 ROWS FETCH NEXT 1 ROWS ONLY
 ) AS [Εξεταζόμενο Μάθημα 1]
 ,(SELECT COUNT(*) AS cnt FROM (
SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN Students ON Students.Class=TmSynd
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  UNION
  SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN StudentChoices ON Choice=TmSynd
  JOIN Students ON Students.StudentID=StudentChoices.StudentID
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  ) AS Set11 WHERE Set11.userPMP=Set1.userPMP

  GROUP BY TeacherName,Subject,userPMP, userSpecialty 
  ORDER BY Subject OFFSET 0 ROWS FETCH NEXT 1 ROWS ONLY
 ) AS [Αριθμός μαθητών 1]
  

  ,(SELECT Subject FROM (
SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN Students ON Students.Class=TmSynd
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  UNION
  SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN StudentChoices ON Choice=TmSynd
  JOIN Students ON Students.StudentID=StudentChoices.StudentID
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  ) AS Set20 WHERE Set20.userPMP=Set1.userPMP 

  GROUP BY TeacherName,Subject,userPMP, userSpecialty 
  ORDER BY Subject OFFSET 1 ROWS FETCH NEXT 1 ROWS ONLY
 ) AS [Εξεταζόμενο Μάθημα 2]
 ,(SELECT COUNT(*) AS cnt FROM (
SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN Students ON Students.Class=TmSynd
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  UNION
  SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN StudentChoices ON Choice=TmSynd
  JOIN Students ON Students.StudentID=StudentChoices.StudentID
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  ) AS Set21 WHERE Set21.userPMP=Set1.userPMP

  GROUP BY TeacherName,Subject,userPMP, userSpecialty 
  ORDER BY Subject OFFSET 1 ROWS FETCH NEXT 1 ROWS ONLY
 ) AS [Αριθμός μαθητών 2]


 ,(SELECT Subject FROM (
SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN Students ON Students.Class=TmSynd
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  UNION
  SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN StudentChoices ON Choice=TmSynd
  JOIN Students ON Students.StudentID=StudentChoices.StudentID
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  ) AS Set30 WHERE Set30.userPMP=Set1.userPMP 

  GROUP BY TeacherName,Subject,userPMP, userSpecialty 
  ORDER BY Subject OFFSET 2 ROWS FETCH NEXT 1 ROWS ONLY
 ) AS [Εξεταζόμενο Μάθημα 3]
 ,(SELECT COUNT(*) AS cnt FROM (
SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN Students ON Students.Class=TmSynd
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  UNION
  SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN StudentChoices ON Choice=TmSynd
  JOIN Students ON Students.StudentID=StudentChoices.StudentID
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  ) AS Set31 WHERE Set31.userPMP=Set1.userPMP

  GROUP BY TeacherName,Subject,userPMP, userSpecialty 
  ORDER BY Subject OFFSET 2 ROWS FETCH NEXT 1 ROWS ONLY
 ) AS [Αριθμός μαθητών 3]


 ,(SELECT Subject FROM (
SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN Students ON Students.Class=TmSynd
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  UNION
  SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN StudentChoices ON Choice=TmSynd
  JOIN Students ON Students.StudentID=StudentChoices.StudentID
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  ) AS Set40 WHERE Set40.userPMP=Set1.userPMP 

  GROUP BY TeacherName,Subject,userPMP, userSpecialty 
  ORDER BY Subject OFFSET 3 ROWS FETCH NEXT 1 ROWS ONLY
 ) AS [Εξεταζόμενο Μάθημα 4]
 ,(SELECT COUNT(*) AS cnt FROM (
SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN Students ON Students.Class=TmSynd
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  UNION
  SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN StudentChoices ON Choice=TmSynd
  JOIN Students ON Students.StudentID=StudentChoices.StudentID
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  ) AS Set41 WHERE Set41.userPMP=Set1.userPMP

  GROUP BY TeacherName,Subject,userPMP, userSpecialty 
  ORDER BY Subject OFFSET 3 ROWS FETCH NEXT 1 ROWS ONLY
 ) AS [Αριθμός μαθητών 4]


 ,(SELECT Subject FROM (
SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN Students ON Students.Class=TmSynd
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  UNION
  SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN StudentChoices ON Choice=TmSynd
  JOIN Students ON Students.StudentID=StudentChoices.StudentID
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  ) AS Set50 WHERE Set50.userPMP=Set1.userPMP 

  GROUP BY TeacherName,Subject,userPMP, userSpecialty 
  ORDER BY Subject OFFSET 4 ROWS FETCH NEXT 1 ROWS ONLY
 ) AS [Εξεταζόμενο Μάθημα 5]
 ,(SELECT COUNT(*) AS cnt FROM (
SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN Students ON Students.Class=TmSynd
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  UNION
  SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN StudentChoices ON Choice=TmSynd
  JOIN Students ON Students.StudentID=StudentChoices.StudentID
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  ) AS Set51 WHERE Set51.userPMP=Set1.userPMP

  GROUP BY TeacherName,Subject,userPMP, userSpecialty 
  ORDER BY Subject OFFSET 4 ROWS FETCH NEXT 1 ROWS ONLY
 ) AS [Αριθμός μαθητών 5]



 ,(SELECT Subject FROM (
SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN Students ON Students.Class=TmSynd
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  UNION
  SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN StudentChoices ON Choice=TmSynd
  JOIN Students ON Students.StudentID=StudentChoices.StudentID
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  ) AS Set60 WHERE Set60.userPMP=Set1.userPMP 

  GROUP BY TeacherName,Subject,userPMP, userSpecialty 
  ORDER BY Subject OFFSET 5 ROWS FETCH NEXT 1 ROWS ONLY
 ) AS [Εξεταζόμενο Μάθημα 6]
 ,(SELECT COUNT(*) AS cnt FROM (
SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN Students ON Students.Class=TmSynd
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  UNION
  SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN StudentChoices ON Choice=TmSynd
  JOIN Students ON Students.StudentID=StudentChoices.StudentID
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  ) AS Set61 WHERE Set61.userPMP=Set1.userPMP

  GROUP BY TeacherName,Subject,userPMP, userSpecialty 
  ORDER BY Subject OFFSET 5 ROWS FETCH NEXT 1 ROWS ONLY
 ) AS [Αριθμός μαθητών 6]



 ,(SELECT Subject FROM (
SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN Students ON Students.Class=TmSynd
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  UNION
  SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN StudentChoices ON Choice=TmSynd
  JOIN Students ON Students.StudentID=StudentChoices.StudentID
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  ) AS Set70 WHERE Set70.userPMP=Set1.userPMP 

  GROUP BY TeacherName,Subject,userPMP, userSpecialty 
  ORDER BY Subject OFFSET 6 ROWS FETCH NEXT 1 ROWS ONLY
 ) AS [Εξεταζόμενο Μάθημα 7]
 ,(SELECT COUNT(*) AS cnt FROM (
SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN Students ON Students.Class=TmSynd
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  UNION
  SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  JOIN StudentChoices ON Choice=TmSynd
  JOIN Students ON Students.StudentID=StudentChoices.StudentID
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  ) AS Set71 WHERE Set71.userPMP=Set1.userPMP

  GROUP BY TeacherName,Subject,userPMP, userSpecialty 
  ORDER BY Subject OFFSET 6 ROWS FETCH NEXT 1 ROWS ONLY
 ) AS [Αριθμός μαθητών 7]

FROM (
SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  LEFT JOIN Students ON Students.Class=TmSynd
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  LEFT JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  UNION
  SELECT distinct userPMP, userSpecialty,[TeacherName]
     ,Subject
	 ,Students.AM
  FROM [" & TimeTable2Use & "]
  LEFT JOIN StudentChoices ON Choice=TmSynd
  LEFT JOIN Students ON Students.StudentID=StudentChoices.StudentID
  LEFT JOIN teachers ON teachers.fullname=[TeacherName]
  LEFT JOIN tblUsers ON tblUsers.userPMP=teachers.PMP
  LEFT JOIN tblExams_Students ON tblExams_Students.AM=Students.AM AND tblExams_Students.ExamsSubject=Subject
  ) AS Set1 

  GROUP BY TeacherName,Subject,userPMP, userSpecialty 
  ORDER BY TeacherName"
                End If
            ' Lists, on each date, the students whose exams that day start at more than one
            ' distinct StartTime, together with every exam they have on that date.
            Case 2 'ΙΔΙΑ ΕΞΕΤΑΖΟΜΕΝΑ ΜΑΘΗΜΑΤΑ ΣΕ ΙΔΙΑ ΩΡΑ ΣΤΗΝ ΙΔΙΑ ΗΜΕΡΟΜΗΝΙΑ
                ' Set01 has one row per student, date and start time. Set02 counts those rows per
                ' student and date, giving the number of distinct start times. Set6 keeps the
                ' student and date pairs where that number is above 1, and Set5 keeps the students
                ' who have at least one such pair. For example, exams at 09:00 and 11:00 on the
                ' same date give cnt = 2, so both rows are listed. Two subjects that both start at
                ' 09:00 give cnt = 1, so they are not listed. Because Set02 groups by AM and
                ' ExamDate, each pair in Set6 is unique and the join does not duplicate output
                ' rows. The facilities column is not filtered in this report.
                SQLstring = "  SELECT  [tblExams_Students].[AM],LastName AS Επώνυμο,FirstName AS Όνομα,Class AS Τμήμα,[tblExams_Students].[ExamsSubject] AS Μάθημα,[ExamRoom] AS Αίθουσα,[Supervisor] AS Επιτηρητής,tblExams_TimeTable.StartTime AS [Ώρα Έναρξης],tblExams_TimeTable.EndTime AS [Ώρα Λήξης],tblExams_TimeTable.ExamDate AS Ημερομηνία FROM [tblExams_Students]
JOIN tblExams_TimeTable on tblExams_TimeTable.ExamsSubject=[tblExams_Students].ExamsSubject JOIN Students on [tblExams_Students].AM=Students.AM
JOIN (SELECT DISTINCT AM FROM (SELECT *, COUNT(*) AS cnt FROM (SELECT  [AM],ExamDate FROM [tblExams_Students] JOIN tblExams_TimeTable on tblExams_TimeTable.ExamsSubject=[tblExams_Students].ExamsSubject GROUP BY AM, ExamDate, StartTime) AS Set01
  GROUP BY AM, ExamDate) AS Set02
  WHERE cnt>1) AS Set5 ON Set5.AM=Students.AM
  JOIN (  SELECT ExamDate, AM FROM (SELECT *, COUNT(*) AS cnt FROM (SELECT  [AM],ExamDate FROM [tblExams_Students] JOIN tblExams_TimeTable on tblExams_TimeTable.ExamsSubject=[tblExams_Students].ExamsSubject GROUP BY AM, ExamDate, StartTime) AS Set01
  GROUP BY AM, ExamDate) AS Set02
  WHERE cnt>1) AS Set6 ON Set6.ExamDate=tblExams_TimeTable.ExamDate and Set6.AM=[tblExams_Students].[AM]
  ORDER BY tblExams_TimeTable.ExamDate , Class, LastName, FirstName,StartTime"

        End Select

        ' Reached with an empty string when the value matched no Case or the Case 1 prompt was
        ' declined.
        If SQLstring <> "" Then
            ' Passes 180 as the third argument, where the maximum-subjects count query passes 0.
            ' The same second argument, -10, is used in both calls.
            dt = RunSqlAccessR(SQLstring, -10, 180)
            ' The grid takes its columns from the DataTable, so the Greek aliases in the SQL
            ' become the column headers.
            dgvOtherInfo.DataSource = dt
            ' Fill stretches the columns to the grid width whatever their number, since the column
            ' count varies between reports and, in Case 0, with the data. Filled columns need no
            ' horizontal scroll bar; with one allowed, Mono's grid shows and hides its two scroll
            ' bars in turn without end when the rows just fill its height.
            dgvOtherInfo.ScrollBars = ScrollBars.Vertical
            dgvOtherInfo.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        Else
            ' Leaves the grid empty, matching the unbinding done at the start of the method.
            dgvOtherInfo.DataSource = Nothing
        End If
        ' Restored on both branches, after the grid has been bound or cleared.
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub cmdExportOtherInfo2Excel_Click(sender As Object, e As EventArgs) Handles cmdExportOtherInfo2Excel.Click
        ' Hands over the grid itself rather than re-running a query, so the export shows exactly
        ' the rows and columns of the report currently loaded, or none if the grid is unbound.
        ExportDGVtoExcel(dgvOtherInfo)
    End Sub
End Class
