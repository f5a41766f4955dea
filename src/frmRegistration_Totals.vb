''' <summary>
''' Shows registration statistics for the current school year and lets the user pick a student from
''' lists built from those statistics. On load it fills summary labels and three category grids, one
''' per class Α, Β and Γ, through RunSqlAccessR, taking the school year from
''' GetDateTimeFromSQLServer. Six radio-button handlers and three category-grid SelectionChanged
''' handlers each replace dgvStudents with a matching student list. Each group detaches the other
''' group's handlers while it changes that group's controls, so one user action loads the list only
''' once. A double-click on an allowed student stores its ID in _StudentID and closes the form, and
''' StudentID exposes that value.
''' </summary>
Public Class frmRegistration_Totals
    ''' <summary>
    ''' Holds the chosen tblRegistration_StudentsID. It stays -1 when the form closes without a
    ''' double-click selection, so -1 means no student was picked.
    ''' </summary>
    Public _StudentID As Integer = -1 'Property για να διαβάσεις τι επέλεξε ο χρήστης

    ''' <summary>
    ''' String view of _StudentID. The getter turns the Integer into text (-1 gives "-1"). The
    ''' setter converts the text back to Integer, which throws for text that is not numeric.
    ''' </summary>
    Public Property StudentID As String
        Get
            Return _StudentID
        End Get
        Set(value As String)
            _StudentID = value
        End Set
    End Property

    ''' <summary>
    ''' Fills all the statistics first, then checks rbAReg. When that changes the checked state,
    ''' RbAReg_CheckedChanged runs and fills dgvStudents with the class Α list, so the form opens
    ''' with a student list already shown.
    ''' </summary>
    Private Sub FrmRegistration_Totals_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadSchool()
        LoadClassA()
        LoadClassB()
        LoadClassC()
        rbAReg.Checked = True
    End Sub

    'ΣΥΝΟΛΑ
    Private Sub LoadSchool()
        ' Counts students for the whole school in the current school year. Each query uses AM IN
        ' (subquery), so a student with several registration rows for the year is counted once.
        ' Unlike the per-class counts, these queries do not leave out registration rows with AM 0.
        Dim cmd As String
        Dim dt As DataTable
        Dim SchoolYear As String
        Dim Year As Integer = GetDateTimeFromSQLServer.Year
        ' Worked example: if the server date is in 2024, Year + 1 is evaluated before the &
        ' concatenation, giving "2024-2025". A registration matches the year through either
        ' SchoolYear or reSchoolYear.
        SchoolYear = Year & "-" & Year + 1

        'Αγόρια
        cmd = "SELECT COUNT(*) AS cnt FROM tblRegistration_Students WHERE Sex='Α' AND AM IN (SELECT AM FROM tblRegistration_Registration WHERE SchoolYear='" & SchoolYear & "' OR reSchoolYear='" & SchoolYear & "')"
        ' COUNT(*) with no GROUP BY returns exactly one row even when nothing matches (value 0),
        ' so Rows(0) always exists.
        dt = RunSqlAccessR(cmd, -10, 0) 'Παίρνω τιμή πρώτης γραμμής: dt.Rows(0)(0)                 
        ' The count comes back as an Object and is assigned straight to Text through Visual Basic
        ' implicit conversion to string.
        lblBoys.Text = dt.Rows(0)("cnt")

        'Κορίτσια
        cmd = "SELECT COUNT(*) AS cnt FROM tblRegistration_Students WHERE Sex='Θ' AND AM IN (SELECT AM FROM tblRegistration_Registration WHERE SchoolYear='" & SchoolYear & "' OR reSchoolYear='" & SchoolYear & "')"
        dt = RunSqlAccessR(cmd, -10, 0) 'Παίρνω τιμή πρώτης γραμμής: dt.Rows(0)(0)        
        lblGirls.Text = dt.Rows(0)("cnt")

        'Σύνολο
        cmd = "SELECT COUNT(*) AS cnt FROM tblRegistration_Students WHERE AM IN (SELECT AM FROM tblRegistration_Registration WHERE SchoolYear='" & SchoolYear & "' OR reSchoolYear='" & SchoolYear & "')"
        ' No Sex filter here, so the total also includes students whose Sex is neither 'Α' nor 'Θ'
        ' and can exceed boys plus girls.
        dt = RunSqlAccessR(cmd, -10, 0) 'Παίρνω τιμή πρώτης γραμμής: dt.Rows(0)(0)        
        lblTotal.Text = dt.Rows(0)("cnt")

    End Sub

    'ΚΑΤΗΓΟΡΙΕΣ ΓΡΑΜΜΑΤΕΩΝ & ΚΑΤΕΥΘΥΝΣΕΩΝ

    'Α ΤΑΞΗ
    Private Sub LoadClassA()
        ' Per-class figures for class Α. These counts join students to registrations, so they
        ' count joined rows: a student with two matching class Α registration rows for the year
        ' adds 2.
        Dim cmd As String
        Dim dt As DataTable
        ' Each Load method asks the server for the date again, so every figure on the form uses
        ' the server's year rather than the local clock.
        Dim Year As Integer = GetDateTimeFromSQLServer.Year
        Dim SchoolYear As String = Year & "-" & Year + 1

        'Αγόρια
        cmd = "SELECT COUNT(*) AS cnt FROM tblRegistration_Students JOIN tblRegistration_Registration ON tblRegistration_Registration.AM=tblRegistration_Students.AM WHERE Sex='Α' AND tblRegistration_Registration.AM<>0 AND Class='Α' AND (SchoolYear='" & SchoolYear & "' OR reSchoolYear='" & SchoolYear & "')"
        ' Sex 'Α' narrows the count to the boys' rows, and AM<>0 drops registration rows whose AM
        ' is 0 before counting.
        dt = RunSqlAccessR(cmd, -10, 0) 'Παίρνω τιμή πρώτης γραμμής: dt.Rows(0)(0)
        lblABoys.Text = dt.Rows(0)("cnt")

        'Κορίτσια
        cmd = "SELECT COUNT(*) AS cnt FROM tblRegistration_Students JOIN tblRegistration_Registration ON tblRegistration_Registration.AM=tblRegistration_Students.AM WHERE Sex='Θ' AND tblRegistration_Registration.AM<>0 AND Class='Α' AND (SchoolYear='" & SchoolYear & "' OR reSchoolYear='" & SchoolYear & "')"
        dt = RunSqlAccessR(cmd, -10, 0) 'Παίρνω τιμή πρώτης γραμμής: dt.Rows(0)(0)
        lblAGirls.Text = dt.Rows(0)("cnt")

        'Σύνολο
        cmd = "SELECT COUNT(*) AS cnt FROM tblRegistration_Students JOIN tblRegistration_Registration ON tblRegistration_Registration.AM=tblRegistration_Students.AM WHERE tblRegistration_Registration.AM<>0 AND Class='Α' AND (SchoolYear='" & SchoolYear & "' OR reSchoolYear='" & SchoolYear & "')"
        ' With no Sex filter, this total counts rows with any Sex value, so it can be larger than
        ' boys plus girls.
        dt = RunSqlAccessR(cmd, -10, 0) 'Παίρνω τιμή πρώτης γραμμής: dt.Rows(0)(0)
        lblATotal.Text = dt.Rows(0)("cnt")

        'ΔΕΝ Γράφτηκαν
        cmd = "SELECT COUNT(*) AS cnt FROM tblRegistration_Students WHERE AM NOT IN (SELECT AM FROM tblRegistration_Registration)"
        ' Not limited by class or year. It counts students with no registration row at all, the
        ' same set that RbANoReg_CheckedChanged lists.
        dt = RunSqlAccessR(cmd, -10, 0) 'Παίρνω τιμή πρώτης γραμμής: dt.Rows(0)(0)
        lblANoReg.Text = dt.Rows(0)("cnt")

        'Α ΤΑΞΗ > Katevthinsis
        cmd = "SELECT * FROM(SELECT CASE   
      WHEN [tblRegistration_Registration].reOMP <>'' THEN [tblRegistration_Registration].reOMP   
      ELSE
	  [tblRegistration_Registration].OMP
   END   
    AS [ΟΜΠ], Sex AS Φύλο, COUNT(Sex) AS [Αρ. Μαθητών]   FROM [tblRegistration_Registration] JOIN tblRegistration_Students ON tblRegistration_Registration.AM=tblRegistration_Students.AM   WHERE Class='Α' AND (SchoolYear='" & SchoolYear & "' OR reSchoolYear='" & SchoolYear & "')   GROUP BY CASE WHEN [tblRegistration_Registration].reOMP <>'' THEN [tblRegistration_Registration].reOMP ELSE [tblRegistration_Registration].OMP END, Sex     
	UNION  SELECT ΟΜΠ, Φύλο, SUM([Αρ. Μαθητών]) AS [Αρ. Μαθητών] FROM (
SELECT CASE   
      WHEN [tblRegistration_Registration].reOMP <>'' THEN [tblRegistration_Registration].reOMP   
      ELSE
	  [tblRegistration_Registration].OMP
   END   
    AS [ΟΜΠ]
, 'Σύνολο' AS Φύλο, COUNT(Sex) AS [Αρ. Μαθητών]   FROM [tblRegistration_Registration] JOIN tblRegistration_Students ON tblRegistration_Registration.AM=tblRegistration_Students.AM   WHERE Class='Α' AND (SchoolYear='" & SchoolYear & "' OR reSchoolYear='" & SchoolYear & "')   GROUP BY [tblRegistration_Registration].OMP,[tblRegistration_Registration].reOMP) AS Set2
GROUP BY ΟΜΠ, Φύλο) AS Set1   
ORDER BY ΟΜΠ, CASE WHEN Φύλο = 'Σύνολο' THEN ' 1' ELSE Φύλο END ASC"
        ' The grid query builds one row per effective OMP and sex, plus one 'Σύνολο' row per OMP.
        ' The effective OMP is reOMP when that is non-empty, else OMP; a NULL reOMP fails the <>
        ' '' test and falls back to OMP. Set2 counts per (OMP, reOMP) pair, and the outer query
        ' sums those counts per effective OMP. Example: OMP X with 3 'Α' rows and 2 'Θ' rows
        ' yields X/Α/3, X/Θ/2 and X/Σύνολο/5. The ORDER BY maps 'Σύνολο' to ' 1', whose leading
        ' space sorts the total ahead of the sex rows.
        dt = RunSqlAccessR(cmd, -10, 0)
        dgvKatA.DefaultCellStyle.Font = New Font("Tahoma", 8)
        dgvKatA.ColumnHeadersDefaultCellStyle.Font = New Font("Tahoma", 8)
        dgvKatA.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        ' The result columns are ΟΜΠ, Φύλο and Αρ. Μαθητών. DgvKatA_SelectionChanged reads the
        ' first two by these names, so renaming an alias here must be matched there.
        dgvKatA.DataSource = dt
        ' Leaves no category row highlighted after binding, so no category filter looks active
        ' when the form opens.
        dgvKatA.ClearSelection()

    End Sub

    'B ΤΑΞΗ
    Private Sub LoadClassB()
        ' Same counts as LoadClassA for class Β, plus a count of students who were in class Α and
        ' have no new registration in class Β.
        Dim cmd As String
        Dim dt As DataTable
        Dim Year As Integer = GetDateTimeFromSQLServer.Year
        Dim SchoolYear As String = Year & "-" & Year + 1

        'Αγόρια
        cmd = "SELECT COUNT(*) AS cnt FROM tblRegistration_Students JOIN tblRegistration_Registration ON tblRegistration_Registration.AM=tblRegistration_Students.AM WHERE Sex='Α' AND tblRegistration_Registration.AM<>0 AND Class='Β' AND (SchoolYear='" & SchoolYear & "' OR reSchoolYear='" & SchoolYear & "')"
        dt = RunSqlAccessR(cmd, -10, 0) 'Παίρνω τιμή πρώτης γραμμής: dt.Rows(0)(0)
        lblBBoys.Text = dt.Rows(0)("cnt")

        'Κορίτσια
        cmd = "SELECT COUNT(*) AS cnt FROM tblRegistration_Students JOIN tblRegistration_Registration ON tblRegistration_Registration.AM=tblRegistration_Students.AM WHERE Sex='Θ' AND tblRegistration_Registration.AM<>0 AND Class='Β' AND (SchoolYear='" & SchoolYear & "' OR reSchoolYear='" & SchoolYear & "')"
        dt = RunSqlAccessR(cmd, -10, 0) 'Παίρνω τιμή πρώτης γραμμής: dt.Rows(0)(0)
        lblBGirls.Text = dt.Rows(0)("cnt")

        'Σύνολο
        cmd = "SELECT COUNT(*) AS cnt FROM tblRegistration_Students JOIN tblRegistration_Registration ON tblRegistration_Registration.AM=tblRegistration_Students.AM WHERE tblRegistration_Registration.AM<>0 AND Class='Β' AND (SchoolYear='" & SchoolYear & "' OR reSchoolYear='" & SchoolYear & "')"
        dt = RunSqlAccessR(cmd, -10, 0) 'Παίρνω τιμή πρώτης γραμμής: dt.Rows(0)(0)
        lblBTotal.Text = dt.Rows(0)("cnt")

        'ΔΕΝ Γράφτηκαν
        Dim SchoolYearA As String = Year & "-" & Year + 1
        ' In this method SchoolYearA is the current year and SchoolYearB the previous one.
        ' RbBNoReg_CheckedChanged uses SchoolYearA for the previous year, so the names do not
        ' carry over between methods. Example for 2024: SchoolYearB = "2023-2024", SchoolYearA =
        ' "2024-2025".
        Dim SchoolYearB As String = Year - 1 & "-" & Year
        cmd = "SELECT COUNT(*) AS cnt FROM tblRegistration_Students 
JOIN tblRegistration_Registration ON tblRegistration_Registration.AM=tblRegistration_Students.AM 
WHERE tblRegistration_Registration.AM<>0 AND Class='Α' AND (SchoolYear='" & SchoolYearB & "' OR reSchoolYear='" & SchoolYearB & "') 
AND tblRegistration_Students.AM NOT IN (SELECT tblRegistration_Students.AM FROM tblRegistration_Students 
JOIN tblRegistration_Registration ON tblRegistration_Registration.AM=tblRegistration_Students.AM 
WHERE tblRegistration_Registration.AM<>0 AND Class='Β' AND (SchoolYear='" & SchoolYearA & "' OR reSchoolYear='" & SchoolYearA & "'))"
        ' Counts previous-year class Α registration rows whose student has no class Β row for the
        ' current year. Example for 2024: a student in Α for 2023-2024 with no Β row for 2024-2025
        ' is counted. RbBNoReg_CheckedChanged lists the same set.
        dt = RunSqlAccessR(cmd, -10, 0) 'Παίρνω τιμή πρώτης γραμμής: dt.Rows(0)(0)
        lblBNoReg.Text = dt.Rows(0)("cnt")

        'Κατεύθυνση2
        cmd = "SELECT * FROM(SELECT CASE   
      WHEN [tblRegistration_Registration].reOMP <>'' THEN [tblRegistration_Registration].reOMP   
      ELSE
	  [tblRegistration_Registration].OMP
   END   
    AS [Κατεύθυνση], Sex AS Φύλο, COUNT(Sex) AS [Αρ. Μαθητών]   FROM [tblRegistration_Registration] JOIN tblRegistration_Students ON tblRegistration_Registration.AM=tblRegistration_Students.AM   WHERE Class='Β' AND (SchoolYear='" & SchoolYearA & "' OR reSchoolYear='" & SchoolYearA & "')   GROUP BY CASE WHEN [tblRegistration_Registration].reOMP <>'' THEN [tblRegistration_Registration].reOMP ELSE [tblRegistration_Registration].OMP END, Sex     
	UNION  SELECT Κατεύθυνση, Φύλο, SUM([Αρ. Μαθητών]) AS [Αρ. Μαθητών] FROM (
SELECT CASE   
      WHEN [tblRegistration_Registration].reOMP <>'' THEN [tblRegistration_Registration].reOMP   
      ELSE
	  [tblRegistration_Registration].OMP
   END   
    AS [Κατεύθυνση]
, 'Σύνολο' AS Φύλο, COUNT(Sex) AS [Αρ. Μαθητών]   FROM [tblRegistration_Registration] JOIN tblRegistration_Students ON tblRegistration_Registration.AM=tblRegistration_Students.AM   WHERE Class='Β' AND (SchoolYear='" & SchoolYearA & "' OR reSchoolYear='" & SchoolYearA & "')   GROUP BY [tblRegistration_Registration].OMP,[tblRegistration_Registration].reOMP) AS Set2
GROUP BY Κατεύθυνση, Φύλο) AS Set1   
ORDER BY Κατεύθυνση, CASE WHEN Φύλο = 'Σύνολο' THEN ' 1' ELSE Φύλο END ASC"
        ' Same grid query as for class Α, but filtered to Class 'Β' and with the first column
        ' named Κατεύθυνση, the name DgvKatB_SelectionChanged reads.
        dt = RunSqlAccessR(cmd, -10, 0)
        dgvKatB.DefaultCellStyle.Font = New Font("Tahoma", 8)
        dgvKatB.ColumnHeadersDefaultCellStyle.Font = New Font("Tahoma", 8)
        dgvKatB.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        dgvKatB.DataSource = dt
        dgvKatB.ClearSelection()
    End Sub

    'Γ ΤΑΞΗ
    Private Sub LoadClassC()
        ' Mirrors LoadClassB one class later: counts for class Γ, the class Β to Γ carry-over
        ' count, and the class Γ category grid.
        Dim cmd As String
        Dim dt As DataTable
        Dim Year As Integer = GetDateTimeFromSQLServer.Year
        Dim SchoolYear As String = Year & "-" & Year + 1

        'Αγόρια
        cmd = "SELECT COUNT(*) AS cnt FROM tblRegistration_Students JOIN tblRegistration_Registration ON tblRegistration_Registration.AM=tblRegistration_Students.AM WHERE Sex='Α' AND tblRegistration_Registration.AM<>0 AND Class='Γ' AND (SchoolYear='" & SchoolYear & "' OR reSchoolYear='" & SchoolYear & "')"
        ' Joined-row count as in the other classes, so duplicate class Γ registration rows for the
        ' year each add one.
        dt = RunSqlAccessR(cmd, -10, 0) 'Παίρνω τιμή πρώτης γραμμής: dt.Rows(0)(0)
        lblCBoys.Text = dt.Rows(0)("cnt")

        'Κορίτσια
        cmd = "SELECT COUNT(*) AS cnt FROM tblRegistration_Students JOIN tblRegistration_Registration ON tblRegistration_Registration.AM=tblRegistration_Students.AM WHERE Sex='Θ' AND tblRegistration_Registration.AM<>0 AND Class='Γ' AND (SchoolYear='" & SchoolYear & "' OR reSchoolYear='" & SchoolYear & "')"
        dt = RunSqlAccessR(cmd, -10, 0) 'Παίρνω τιμή πρώτης γραμμής: dt.Rows(0)(0)
        lblCGirls.Text = dt.Rows(0)("cnt")

        'Σύνολο
        cmd = "SELECT COUNT(*) AS cnt FROM tblRegistration_Students JOIN tblRegistration_Registration ON tblRegistration_Registration.AM=tblRegistration_Students.AM WHERE tblRegistration_Registration.AM<>0 AND Class='Γ' AND (SchoolYear='" & SchoolYear & "' OR reSchoolYear='" & SchoolYear & "')"
        dt = RunSqlAccessR(cmd, -10, 0) 'Παίρνω τιμή πρώτης γραμμής: dt.Rows(0)(0)
        lblCTotal.Text = dt.Rows(0)("cnt")

        'ΔΕΝ Γράφτηκαν
        Dim SchoolYearA As String = Year & "-" & Year + 1
        ' As in LoadClassB, SchoolYearB is the previous year and SchoolYearA the current one. For
        ' 2024 they are "2023-2024" and "2024-2025".
        Dim SchoolYearB As String = Year - 1 & "-" & Year
        cmd = "SELECT COUNT(*) AS cnt FROM tblRegistration_Students 
JOIN tblRegistration_Registration ON tblRegistration_Registration.AM=tblRegistration_Students.AM 
WHERE tblRegistration_Registration.AM<>0 AND Class='Β' AND (SchoolYear='" & SchoolYearB & "' OR reSchoolYear='" & SchoolYearB & "') 
AND tblRegistration_Students.AM NOT IN (SELECT tblRegistration_Students.AM FROM tblRegistration_Students 
JOIN tblRegistration_Registration ON tblRegistration_Registration.AM=tblRegistration_Students.AM 
WHERE tblRegistration_Registration.AM<>0 AND Class='Γ' AND (SchoolYear='" & SchoolYearA & "' OR reSchoolYear='" & SchoolYearA & "'))"
        ' Counts previous-year class Β rows whose student has no class Γ row this year.
        ' RbCNoReg_CheckedChanged lists the same set.
        dt = RunSqlAccessR(cmd, -10, 0) 'Παίρνω τιμή πρώτης γραμμής: dt.Rows(0)(0)
        lblCNoReg.Text = dt.Rows(0)("cnt")

        'Κατεύθυνση2
        cmd = "SELECT * FROM(SELECT CASE   
      WHEN [tblRegistration_Registration].reOMP <>'' THEN [tblRegistration_Registration].reOMP   
      ELSE
	  [tblRegistration_Registration].OMP
   END   
    AS [Κατεύθυνση], Sex AS Φύλο, COUNT(Sex) AS [Αρ. Μαθητών]   FROM [tblRegistration_Registration] JOIN tblRegistration_Students ON tblRegistration_Registration.AM=tblRegistration_Students.AM   WHERE Class='Γ' AND (SchoolYear='" & SchoolYearA & "' OR reSchoolYear='" & SchoolYearA & "')   GROUP BY CASE WHEN [tblRegistration_Registration].reOMP <>'' THEN [tblRegistration_Registration].reOMP ELSE [tblRegistration_Registration].OMP END, Sex     
	UNION  SELECT Κατεύθυνση, Φύλο, SUM([Αρ. Μαθητών]) AS [Αρ. Μαθητών] FROM (
SELECT CASE   
      WHEN [tblRegistration_Registration].reOMP <>'' THEN [tblRegistration_Registration].reOMP   
      ELSE
	  [tblRegistration_Registration].OMP
   END   
    AS [Κατεύθυνση]
, 'Σύνολο' AS Φύλο, COUNT(Sex) AS [Αρ. Μαθητών]   FROM [tblRegistration_Registration] JOIN tblRegistration_Students ON tblRegistration_Registration.AM=tblRegistration_Students.AM   WHERE Class='Γ' AND (SchoolYear='" & SchoolYearA & "' OR reSchoolYear='" & SchoolYearA & "')   GROUP BY [tblRegistration_Registration].OMP,[tblRegistration_Registration].reOMP) AS Set2
GROUP BY Κατεύθυνση, Φύλο) AS Set1   
ORDER BY Κατεύθυνση, CASE WHEN Φύλο = 'Σύνολο' THEN ' 1' ELSE Φύλο END ASC"
        ' Class Γ version of the grid query. DgvKatC_SelectionChanged reads its Κατεύθυνση and
        ' Φύλο columns.
        dt = RunSqlAccessR(cmd, -10, 0)
        dgvKatC.DefaultCellStyle.Font = New Font("Tahoma", 8)
        dgvKatC.ColumnHeadersDefaultCellStyle.Font = New Font("Tahoma", 8)
        dgvKatC.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        dgvKatC.DataSource = dt
        dgvKatC.ClearSelection()

    End Sub


    'ΕΜΦΑΝΙΣΗ ΜΑΘΗΤΩΝ ΣΤΟΥΣ ΟΠΟΙΟΥΣ ΕΠΕΛΕΞΕ Ο ΧΡΗΣΤΗΣ ΝΑ ΠΑΤΗΣΕΙ ΣΤΙΣ ΕΠΙΛΟΓΕΣ ΤΟΥ groupbox

    Private Sub RbAReg_CheckedChanged(sender As Object, e As EventArgs) Handles rbAReg.CheckedChanged
        ' The category grids' SelectionChanged handlers are detached while their selection is
        ' cleared. Otherwise ClearSelection could raise SelectionChanged and, with a CurrentRow
        ' still set, reload dgvStudents with a category list and re-check the radio buttons.
        RemoveHandler dgvKatA.SelectionChanged, AddressOf DgvKatA_SelectionChanged
        RemoveHandler dgvKatB.SelectionChanged, AddressOf DgvKatB_SelectionChanged
        RemoveHandler dgvKatC.SelectionChanged, AddressOf DgvKatC_SelectionChanged
        dgvKatA.ClearSelection()
        dgvKatB.ClearSelection()
        dgvKatC.ClearSelection()
        ' The handlers are reattached straight away, so a later click on a category row filters
        ' the list again.
        AddHandler dgvKatA.SelectionChanged, AddressOf DgvKatA_SelectionChanged
        AddHandler dgvKatB.SelectionChanged, AddressOf DgvKatB_SelectionChanged
        AddHandler dgvKatC.SelectionChanged, AddressOf DgvKatC_SelectionChanged

        ' CheckedChanged fires for the button being unchecked as well as for the one being
        ' checked. This guard makes only the newly checked button run its query.
        If rbAReg.Checked Then
            Dim cmd As String
            Dim dt As DataTable
            Dim Year As Integer = GetDateTimeFromSQLServer.Year
            ' Example: 2024 gives "2024-2025", matched against either SchoolYear or reSchoolYear.
            Dim SchooolYear As String = Year & "-" & Year + 1

            ' The list returns tblRegistration_StudentsID and Exclude.
            ' DgvStudents_DataSourceChanged hides both, and DgvStudents_CellDoubleClick reads them
            ' by name, so every student query in this form returns these two columns.
            cmd = "SELECT tblRegistration_StudentsID, Exclude, tblRegistration_Registration.AM, ID AS [Αρ. Ταυτότητας], Sex AS Φύλο, LastName AS Επίθετο, FirstName AS Όνομα, FatherName AS [Όνομα Πατέρα], MotherName AS [Όνομα Μητέρας] FROM tblRegistration_Students JOIN tblRegistration_Registration ON tblRegistration_Registration.AM=tblRegistration_Students.AM WHERE tblRegistration_Registration.AM<>0 AND Class='Α' AND (SchoolYear='" & SchooolYear & "' OR reSchoolYear='" & SchooolYear & "')
            ORDER BY Επίθετο, Όνομα, AM"
            dt = RunSqlAccessR(cmd, -10, 0)
            ' Setting DataSource raises DataSourceChanged, which hides the ID and Exclude columns
            ' and sizes the rest.
            dgvStudents.DataSource = dt
        End If
    End Sub

    ''' <summary>
    ''' Class Β version of RbAReg_CheckedChanged: the same handler detach and selection clear, then
    ''' the current-year class Β list.
    ''' </summary>
    Private Sub RbBReg_CheckedChanged(sender As Object, e As EventArgs) Handles rbBReg.CheckedChanged
        RemoveHandler dgvKatA.SelectionChanged, AddressOf DgvKatA_SelectionChanged
        RemoveHandler dgvKatB.SelectionChanged, AddressOf DgvKatB_SelectionChanged
        RemoveHandler dgvKatC.SelectionChanged, AddressOf DgvKatC_SelectionChanged
        dgvKatA.ClearSelection()
        dgvKatB.ClearSelection()
        dgvKatC.ClearSelection()
        AddHandler dgvKatA.SelectionChanged, AddressOf DgvKatA_SelectionChanged
        AddHandler dgvKatB.SelectionChanged, AddressOf DgvKatB_SelectionChanged
        AddHandler dgvKatC.SelectionChanged, AddressOf DgvKatC_SelectionChanged

        If rbBReg.Checked Then
            Dim cmd As String
            Dim dt As DataTable
            Dim Year As Integer = GetDateTimeFromSQLServer.Year
            Dim SchooolYear As String = Year & "-" & Year + 1

            cmd = "SELECT tblRegistration_StudentsID, Exclude, tblRegistration_Registration.AM, ID AS [Αρ. Ταυτότητας], Sex AS Φύλο, LastName AS Επίθετο, FirstName AS Όνομα, FatherName AS [Όνομα Πατέρα], MotherName AS [Όνομα Μητέρας] FROM tblRegistration_Students JOIN tblRegistration_Registration ON tblRegistration_Registration.AM=tblRegistration_Students.AM WHERE tblRegistration_Registration.AM<>0 AND Class='Β' AND (SchoolYear='" & SchooolYear & "' OR reSchoolYear='" & SchooolYear & "')
            ORDER BY Επίθετο, Όνομα, AM"
            dt = RunSqlAccessR(cmd, -10, 0)
            dgvStudents.DataSource = dt

        End If
    End Sub

    ''' <summary>
    ''' Class Γ version of RbAReg_CheckedChanged: the same handler detach and selection clear, then
    ''' the current-year class Γ list.
    ''' </summary>
    Private Sub RbCReg_CheckedChanged(sender As Object, e As EventArgs) Handles rbCReg.CheckedChanged
        RemoveHandler dgvKatA.SelectionChanged, AddressOf DgvKatA_SelectionChanged
        RemoveHandler dgvKatB.SelectionChanged, AddressOf DgvKatB_SelectionChanged
        RemoveHandler dgvKatC.SelectionChanged, AddressOf DgvKatC_SelectionChanged
        dgvKatA.ClearSelection()
        dgvKatB.ClearSelection()
        dgvKatC.ClearSelection()
        AddHandler dgvKatA.SelectionChanged, AddressOf DgvKatA_SelectionChanged
        AddHandler dgvKatB.SelectionChanged, AddressOf DgvKatB_SelectionChanged
        AddHandler dgvKatC.SelectionChanged, AddressOf DgvKatC_SelectionChanged

        If rbCReg.Checked Then
            Dim cmd As String
            Dim dt As DataTable
            Dim Year As Integer = GetDateTimeFromSQLServer.Year
            Dim SchooolYear As String = Year & "-" & Year + 1

            cmd = "SELECT tblRegistration_StudentsID, Exclude, tblRegistration_Registration.AM, ID AS [Αρ. Ταυτότητας], Sex AS Φύλο, LastName AS Επίθετο, FirstName AS Όνομα, FatherName AS [Όνομα Πατέρα], MotherName AS [Όνομα Μητέρας] FROM tblRegistration_Students JOIN tblRegistration_Registration ON tblRegistration_Registration.AM=tblRegistration_Students.AM WHERE tblRegistration_Registration.AM<>0 AND Class='Γ' AND (SchoolYear='" & SchooolYear & "' OR reSchoolYear='" & SchooolYear & "')
            ORDER BY Επίθετο, Όνομα, AM"
            dt = RunSqlAccessR(cmd, -10, 0)
            dgvStudents.DataSource = dt

        End If
    End Sub

    ''' <summary>
    ''' Lists students with no registration row at all, in any class or year, which is why no school
    ''' year is computed here. The same set gives the lblANoReg count.
    ''' </summary>
    Private Sub RbANoReg_CheckedChanged(sender As Object, e As EventArgs) Handles rbANoReg.CheckedChanged
        RemoveHandler dgvKatA.SelectionChanged, AddressOf DgvKatA_SelectionChanged
        RemoveHandler dgvKatB.SelectionChanged, AddressOf DgvKatB_SelectionChanged
        RemoveHandler dgvKatC.SelectionChanged, AddressOf DgvKatC_SelectionChanged
        dgvKatA.ClearSelection()
        dgvKatB.ClearSelection()
        dgvKatC.ClearSelection()
        AddHandler dgvKatA.SelectionChanged, AddressOf DgvKatA_SelectionChanged
        AddHandler dgvKatB.SelectionChanged, AddressOf DgvKatB_SelectionChanged
        AddHandler dgvKatC.SelectionChanged, AddressOf DgvKatC_SelectionChanged

        If rbANoReg.Checked Then
            Dim cmd As String
            Dim dt As DataTable

            ' AM is taken from tblRegistration_Students because this query has no join to
            ' tblRegistration_Registration.
            cmd = "SELECT tblRegistration_StudentsID, Exclude, tblRegistration_Students.AM, ID AS [Αρ. Ταυτότητας], Sex AS Φύλο, LastName AS Επίθετο, FirstName AS Όνομα, FatherName AS [Όνομα Πατέρα], MotherName AS [Όνομα Μητέρας] FROM tblRegistration_Students WHERE AM NOT IN (SELECT AM FROM tblRegistration_Registration)
ORDER BY Επίθετο, Όνομα, AM"


            dt = RunSqlAccessR(cmd, -10, 0)
            dgvStudents.DataSource = dt
        End If
    End Sub

    ''' <summary>
    ''' Lists the students counted in lblBNoReg: those in class Α in the previous year with no class
    ''' Β row in the current year.
    ''' </summary>
    Private Sub RbBNoReg_CheckedChanged(sender As Object, e As EventArgs) Handles rbBNoReg.CheckedChanged
        RemoveHandler dgvKatA.SelectionChanged, AddressOf DgvKatA_SelectionChanged
        RemoveHandler dgvKatB.SelectionChanged, AddressOf DgvKatB_SelectionChanged
        RemoveHandler dgvKatC.SelectionChanged, AddressOf DgvKatC_SelectionChanged
        dgvKatA.ClearSelection()
        dgvKatB.ClearSelection()
        dgvKatC.ClearSelection()
        AddHandler dgvKatA.SelectionChanged, AddressOf DgvKatA_SelectionChanged
        AddHandler dgvKatB.SelectionChanged, AddressOf DgvKatB_SelectionChanged
        AddHandler dgvKatC.SelectionChanged, AddressOf DgvKatC_SelectionChanged

        If rbBNoReg.Checked Then
            Dim cmd As String
            Dim dt As DataTable
            Dim Year As Integer = GetDateTimeFromSQLServer.Year
            ' Here SchoolYearA is the previous year and SchoolYear the current one. For 2024 they
            ' are "2023-2024" and "2024-2025".
            Dim SchoolYearA As String = Year - 1 & "-" & Year
            Dim SchoolYear As String = Year & "-" & Year + 1
            SchoolYearA = Year - 1 & "-" & Year

            cmd = "SELECT tblRegistration_StudentsID, Exclude, tblRegistration_Registration.AM, ID AS [Αρ. Ταυτότητας], Sex AS Φύλο, LastName AS Επίθετο, FirstName AS Όνομα, FatherName AS [Όνομα Πατέρα], MotherName AS [Όνομα Μητέρας] FROM tblRegistration_Students 
JOIN tblRegistration_Registration ON tblRegistration_Registration.AM=tblRegistration_Students.AM 
WHERE tblRegistration_Registration.AM<>0 AND Class='Α' AND (SchoolYear='" & SchoolYearA & "' OR reSchoolYear='" & SchoolYearA & "') 
AND tblRegistration_Students.AM NOT IN (SELECT tblRegistration_Students.AM FROM tblRegistration_Students 
JOIN tblRegistration_Registration ON tblRegistration_Registration.AM=tblRegistration_Students.AM 
WHERE tblRegistration_Registration.AM<>0 AND Class='Β' AND (SchoolYear='" & SchoolYear & "' OR reSchoolYear='" & SchoolYear & "'))
ORDER BY Επίθετο, Όνομα, AM"

            dt = RunSqlAccessR(cmd, -10, 0)
            dgvStudents.DataSource = dt
        End If
    End Sub

    ''' <summary>
    ''' Lists the students counted in lblCNoReg: those in class Β in the previous year with no class
    ''' Γ row in the current year.
    ''' </summary>
    Private Sub RbCNoReg_CheckedChanged(sender As Object, e As EventArgs) Handles rbCNoReg.CheckedChanged
        RemoveHandler dgvKatA.SelectionChanged, AddressOf DgvKatA_SelectionChanged
        RemoveHandler dgvKatB.SelectionChanged, AddressOf DgvKatB_SelectionChanged
        RemoveHandler dgvKatC.SelectionChanged, AddressOf DgvKatC_SelectionChanged
        dgvKatA.ClearSelection()
        dgvKatB.ClearSelection()
        dgvKatC.ClearSelection()
        AddHandler dgvKatA.SelectionChanged, AddressOf DgvKatA_SelectionChanged
        AddHandler dgvKatB.SelectionChanged, AddressOf DgvKatB_SelectionChanged
        AddHandler dgvKatC.SelectionChanged, AddressOf DgvKatC_SelectionChanged

        If rbCNoReg.Checked Then
            Dim cmd As String
            Dim dt As DataTable
            Dim Year As Integer = GetDateTimeFromSQLServer.Year
            Dim SchoolYearA As String = Year - 1 & "-" & Year
            ' SchoolYearAA is the current year and is used for the class Γ check. SchoolYearA is
            ' the previous year and is used for the class Β rows.
            Dim SchoolYearAA As String = Year & "-" & Year + 1
            SchoolYearA = Year - 1 & "-" & Year

            cmd = "SELECT tblRegistration_StudentsID, Exclude, tblRegistration_Registration.AM, ID AS [Αρ. Ταυτότητας], Sex AS Φύλο, LastName AS Επίθετο, FirstName AS Όνομα, FatherName AS [Όνομα Πατέρα], MotherName AS [Όνομα Μητέρας] FROM tblRegistration_Students 
JOIN tblRegistration_Registration ON tblRegistration_Registration.AM=tblRegistration_Students.AM 
WHERE tblRegistration_Registration.AM<>0 AND Class='Β' AND (SchoolYear='" & SchoolYearA & "' OR reSchoolYear='" & SchoolYearA & "') 
AND tblRegistration_Students.AM NOT IN (SELECT tblRegistration_Students.AM FROM tblRegistration_Students 
JOIN tblRegistration_Registration ON tblRegistration_Registration.AM=tblRegistration_Students.AM 
WHERE tblRegistration_Registration.AM<>0 AND Class='Γ' AND (SchoolYear='" & SchoolYearAA & "' OR reSchoolYear='" & SchoolYearAA & "'))
ORDER BY Επίθετο, Όνομα, AM"

            dt = RunSqlAccessR(cmd, -10, 0)
            dgvStudents.DataSource = dt
        End If
    End Sub

    'DOUBLECLICK ΣΤΟΝ ΜΑΘΗΤΗ
    Private Sub DgvStudents_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvStudents.CellDoubleClick
        If e.RowIndex = -1 Then Exit Sub 'Το κλικ έγινε στην κεφαλίδα
        ' Students flagged Exclude are not returned to the caller: the user gets a message and the
        ' form stays open. The row is read through CurrentRow rather than e.RowIndex.
        If dgvStudents.CurrentRow.Cells("Exclude").Value = True Then
            MsgBox("Η εγγραφή του μαθητή έχει ιδιαιτερότητα." & vbCrLf & "Παρακαλώ επικοινωνήστε με τον υπεύθυνο εγγραφών", MsgBoxStyle.Information, "Επικοινωνήστε με τον υπεύθυνο εγγραφών")
        Else
            ' Takes the ID from the hidden cell. Because the field is Integer, the cell value is
            ' converted on assignment.
            _StudentID = dgvStudents.CurrentRow.Cells("tblRegistration_StudentsID").Value
            ' Closing ends the selection, and StudentID now holds the chosen ID instead of -1.
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Runs after every DataSource swap. The column check covers a grid that has no columns yet.
    ''' When tblRegistration_StudentsID is present, Exclude is expected as well, since every student
    ''' query here returns both.
    ''' </summary>
    Private Sub DgvStudents_DataSourceChanged(sender As Object, e As EventArgs) Handles dgvStudents.DataSourceChanged
        If Not IsNothing(dgvStudents.Columns("tblRegistration_StudentsID")) Then
            dgvStudents.Columns("tblRegistration_StudentsID").Visible = False 'Φροντίζω να μην είναι εμφανή τα ID
            dgvStudents.Columns("Exclude").Visible = False

            dgvStudents.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill 'Φροντίζω να έχουν δοθεί κατάλληλα μεγέθη στα πεδία
        End If
    End Sub

    ' ΕΜΦΑΝΙΣΗ ΜΑΘΗΤΩΝ ΑΝΑΛΟΓΩΣ ΤΗΝ ΕΠΙΛΟΓΗ ΣΤΙΣ ΚΑΤΗΓΟΡΙΕΣ ΓΡΑΜΜΑΤΕΩΝ ΚΑΙ ΤΟ ΦΥΛΟ

    Private Sub DgvKatA_SelectionChanged(sender As Object, e As EventArgs) Handles dgvKatA.SelectionChanged
        ' Shows the class Α students in the clicked OMP and sex. CurrentRow is Nothing when the
        ' grid is empty or has no current cell, and then nothing is loaded.
        If Not IsNothing(dgvKatA.CurrentRow) Then

            ' The radio handlers are detached while the buttons are set to class Α, so
            ' RbAReg_CheckedChanged does not replace the filtered list with the full class list or
            ' clear this grid's selection.
            RemoveHandler rbAReg.CheckedChanged, AddressOf RbAReg_CheckedChanged
            RemoveHandler rbANoReg.CheckedChanged, AddressOf RbANoReg_CheckedChanged
            RemoveHandler rbBReg.CheckedChanged, AddressOf RbBReg_CheckedChanged
            RemoveHandler rbBNoReg.CheckedChanged, AddressOf RbBNoReg_CheckedChanged
            RemoveHandler rbCReg.CheckedChanged, AddressOf RbCReg_CheckedChanged
            RemoveHandler rbCNoReg.CheckedChanged, AddressOf RbCNoReg_CheckedChanged
            ' Only rbAReg ends up checked, so the radio group shows which class the filtered list
            ' belongs to.
            rbAReg.Checked = True
            rbANoReg.Checked = False
            rbBReg.Checked = False
            rbBNoReg.Checked = False
            rbCReg.Checked = False
            rbCNoReg.Checked = False
            AddHandler rbAReg.CheckedChanged, AddressOf RbAReg_CheckedChanged
            AddHandler rbANoReg.CheckedChanged, AddressOf RbANoReg_CheckedChanged
            AddHandler rbBReg.CheckedChanged, AddressOf RbBReg_CheckedChanged
            AddHandler rbBNoReg.CheckedChanged, AddressOf RbBNoReg_CheckedChanged
            AddHandler rbCReg.CheckedChanged, AddressOf RbCReg_CheckedChanged
            AddHandler rbCNoReg.CheckedChanged, AddressOf RbCNoReg_CheckedChanged

            Dim cmd As String
            Dim dt As DataTable
            ' Reads the ΟΜΠ and Φύλο cells by the column names LoadClassA gives the grid. The cell
            ' values are converted to String implicitly.
            Dim Katefthinsis As String = dgvKatA.CurrentRow.Cells("ΟΜΠ").Value
            Dim Fylo As String = dgvKatA.CurrentRow.Cells("Φύλο").Value
            Dim Fsql As String = ""
            ' A 'Σύνολο' row adds no sex filter, so all sexes in the OMP are listed. Any other row
            ' adds one, for example Φύλο 'Θ' gives " AND Sex='Θ'". Single quotes are doubled so
            ' the value stays inside its SQL literal.
            If Fylo <> "Σύνολο" Then Fsql = " AND Sex='" & Replace(Fylo, "'", "''") & "'"
            ' Same quote doubling for the OMP value: X'Y becomes X''Y.
            Katefthinsis = Replace(Katefthinsis, "'", "''")
            Dim Year As Integer = GetDateTimeFromSQLServer.Year
            Dim SchoolYear As String = Year & "-" & Year + 1

            ' A row matches when its OMP equals the chosen value, or when its reOMP equals it and
            ' reReceiptNo is non-empty; a NULL reReceiptNo fails the <> '' test. The sex filter is
            ' appended after the closing parenthesis, so it applies to both branches.
            cmd = "SELECT tblRegistration_StudentsID, Exclude, tblRegistration_Registration.AM, ID AS [Αρ. Ταυτότητας], Sex AS Φύλο, LastName AS Επίθετο, FirstName AS Όνομα, FatherName AS [Όνομα Πατέρα], MotherName AS [Όνομα Μητέρας] FROM tblRegistration_Students JOIN tblRegistration_Registration ON tblRegistration_Registration.AM=tblRegistration_Students.AM WHERE tblRegistration_Registration.AM<>0 AND Class='Α' AND (SchoolYear='" & SchoolYear & "' OR reSchoolYear='" & SchoolYear & "') AND (tblRegistration_Registration.OMP='" & Katefthinsis & "' OR (tblRegistration_Registration.reOMP='" & Katefthinsis & "' AND tblRegistration_Registration.reReceiptNo<>''))" & Fsql & " ORDER BY Επίθετο, Όνομα, AM"

            dt = RunSqlAccessR(cmd, -10, 0)
            dgvStudents.DataSource = dt
        End If
    End Sub

    ''' <summary>
    ''' Class Β version of DgvKatA_SelectionChanged: it checks only rbBReg and filters on the
    ''' Κατεύθυνση column built by LoadClassB.
    ''' </summary>
    Private Sub DgvKatB_SelectionChanged(sender As Object, e As EventArgs) Handles dgvKatB.SelectionChanged
        If Not IsNothing(dgvKatB.CurrentRow) Then

            RemoveHandler rbAReg.CheckedChanged, AddressOf RbAReg_CheckedChanged
            RemoveHandler rbANoReg.CheckedChanged, AddressOf RbANoReg_CheckedChanged
            RemoveHandler rbBReg.CheckedChanged, AddressOf RbBReg_CheckedChanged
            RemoveHandler rbBNoReg.CheckedChanged, AddressOf RbBNoReg_CheckedChanged
            RemoveHandler rbCReg.CheckedChanged, AddressOf RbCReg_CheckedChanged
            RemoveHandler rbCNoReg.CheckedChanged, AddressOf RbCNoReg_CheckedChanged
            rbAReg.Checked = False
            rbANoReg.Checked = False
            rbBReg.Checked = True
            rbBNoReg.Checked = False
            rbCReg.Checked = False
            rbCNoReg.Checked = False
            AddHandler rbAReg.CheckedChanged, AddressOf RbAReg_CheckedChanged
            AddHandler rbANoReg.CheckedChanged, AddressOf RbANoReg_CheckedChanged
            AddHandler rbBReg.CheckedChanged, AddressOf RbBReg_CheckedChanged
            AddHandler rbBNoReg.CheckedChanged, AddressOf RbBNoReg_CheckedChanged
            AddHandler rbCReg.CheckedChanged, AddressOf RbCReg_CheckedChanged
            AddHandler rbCNoReg.CheckedChanged, AddressOf RbCNoReg_CheckedChanged

            Dim cmd As String
            Dim dt As DataTable
            ' This column name must match the alias in the class Β grid query; class Α uses ΟΜΠ
            ' instead.
            Dim Katefthinsis As String = dgvKatB.CurrentRow.Cells("Κατεύθυνση").Value
            Dim Fylo As String = dgvKatB.CurrentRow.Cells("Φύλο").Value
            Dim Fsql As String = ""
            If Fylo <> "Σύνολο" Then Fsql = " AND Sex='" & Replace(Fylo, "'", "''") & "'"
            Katefthinsis = Replace(Katefthinsis, "'", "''")
            Dim Year As Integer = GetDateTimeFromSQLServer.Year
            Dim SchoolYear As String = Year & "-" & Year + 1

            cmd = "SELECT tblRegistration_StudentsID, Exclude, tblRegistration_Registration.AM, ID AS [Αρ. Ταυτότητας], Sex AS Φύλο, LastName AS Επίθετο, FirstName AS Όνομα, FatherName AS [Όνομα Πατέρα], MotherName AS [Όνομα Μητέρας] FROM tblRegistration_Students JOIN tblRegistration_Registration ON tblRegistration_Registration.AM=tblRegistration_Students.AM WHERE tblRegistration_Registration.AM<>0 AND Class='Β' AND (SchoolYear='" & SchoolYear & "' OR reSchoolYear='" & SchoolYear & "') AND (tblRegistration_Registration.OMP='" & Katefthinsis & "' OR (tblRegistration_Registration.reOMP='" & Katefthinsis & "' AND tblRegistration_Registration.reReceiptNo<>''))" & Fsql & " ORDER BY Επίθετο, Όνομα, AM"

            dt = RunSqlAccessR(cmd, -10, 0)

            dgvStudents.DataSource = dt

        End If
    End Sub

    ''' <summary>
    ''' Class Γ version of DgvKatA_SelectionChanged: it checks only rbCReg and filters on the
    ''' Κατεύθυνση column built by LoadClassC.
    ''' </summary>
    Private Sub DgvKatC_SelectionChanged(sender As Object, e As EventArgs) Handles dgvKatC.SelectionChanged

        If Not IsNothing(dgvKatC.CurrentRow) Then

            RemoveHandler rbAReg.CheckedChanged, AddressOf RbAReg_CheckedChanged
            RemoveHandler rbANoReg.CheckedChanged, AddressOf RbANoReg_CheckedChanged
            RemoveHandler rbBReg.CheckedChanged, AddressOf RbBReg_CheckedChanged
            RemoveHandler rbBNoReg.CheckedChanged, AddressOf RbBNoReg_CheckedChanged
            RemoveHandler rbCReg.CheckedChanged, AddressOf RbCReg_CheckedChanged
            RemoveHandler rbCNoReg.CheckedChanged, AddressOf RbCNoReg_CheckedChanged
            rbAReg.Checked = False
            rbANoReg.Checked = False
            rbBReg.Checked = False
            rbBNoReg.Checked = False
            rbCReg.Checked = True
            rbCNoReg.Checked = False
            AddHandler rbAReg.CheckedChanged, AddressOf RbAReg_CheckedChanged
            AddHandler rbANoReg.CheckedChanged, AddressOf RbANoReg_CheckedChanged
            AddHandler rbBReg.CheckedChanged, AddressOf RbBReg_CheckedChanged
            AddHandler rbBNoReg.CheckedChanged, AddressOf RbBNoReg_CheckedChanged
            AddHandler rbCReg.CheckedChanged, AddressOf RbCReg_CheckedChanged
            AddHandler rbCNoReg.CheckedChanged, AddressOf RbCNoReg_CheckedChanged

            Dim cmd As String
            Dim dt As DataTable
            ' Κατεύθυνση is the alias from the class Γ grid query in LoadClassC, and the quote
            ' doubling below applies to it as in the other grids.
            Dim Katefthinsis As String = dgvKatC.CurrentRow.Cells("Κατεύθυνση").Value
            Dim Fylo As String = dgvKatC.CurrentRow.Cells("Φύλο").Value
            Dim Fsql As String = ""
            If Fylo <> "Σύνολο" Then Fsql = " AND Sex='" & Replace(Fylo, "'", "''") & "'"
            Katefthinsis = Replace(Katefthinsis, "'", "''")
            Dim Year As Integer = GetDateTimeFromSQLServer.Year
            Dim SchoolYear As String = Year & "-" & Year + 1


            cmd = "SELECT tblRegistration_StudentsID, Exclude, tblRegistration_Registration.AM, ID AS [Αρ. Ταυτότητας], Sex AS Φύλο, LastName AS Επίθετο, FirstName AS Όνομα, FatherName AS [Όνομα Πατέρα], MotherName AS [Όνομα Μητέρας] FROM tblRegistration_Students JOIN tblRegistration_Registration ON tblRegistration_Registration.AM=tblRegistration_Students.AM WHERE tblRegistration_Registration.AM<>0 AND Class='Γ' AND (SchoolYear='" & SchoolYear & "' OR reSchoolYear='" & SchoolYear & "') AND (tblRegistration_Registration.OMP='" & Katefthinsis & "' OR (tblRegistration_Registration.reOMP='" & Katefthinsis & "' AND tblRegistration_Registration.reReceiptNo<>''))" & Fsql & " ORDER BY Επίθετο, Όνομα, AM"

            ' The filtered list replaces dgvStudents' source. DataSourceChanged then hides the ID
            ' and Exclude columns as for every other list.
            dt = RunSqlAccessR(cmd, -10, 0)

            dgvStudents.DataSource = dt
        End If

    End Sub

End Class
