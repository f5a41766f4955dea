' Fills two drop-down lists from the database: one of classes, and one of students filtered by the
' chosen class. It then shows in the grid the distinct teachers and subjects linked to the
' timetable groups those students chose. Choosing a class reloads the student list with its change
' handler detached, then loads the class results; choosing a student loads that student's results,
' or falls back to the class results. Both lists bind a text/value table where value 0 means
' "all". Every grid rebind refreshes the distinct teacher and subject counts.
Imports System.Windows.Forms

Public Class frmSearchTeacher
    Private Sub frmSearchTeacher_Load(sender As Object, e As EventArgs) Handles Me.Load
        LoadClasses()
    End Sub

    ''' <summary>
    ''' Builds the class list with the "all classes" entry under key 0 and each distinct class that
    ''' has choices under serials 1, 2, 3 in name order.
    ''' </summary>
    Private Sub LoadClasses()
        Dim dtbl As New DataTable
        dtbl.Columns.Add("text", Type.GetType("System.String"))
        dtbl.Columns.Add("value", Type.GetType("System.Int32"))
        Dim serial As Integer = 0
        Dim dict As New Dictionary(Of Integer, String) From {
    {serial, "Όλα τα Τμήματα"}
}
        Dim dt As DataTable

        Dim sql = "SELECT DISTINCT Class FROM Students JOIN StudentChoices ON Students.StudentID=StudentChoices.StudentID ORDER BY Class"
        dt = RunSqlAccessR(sql, -10, 0)
        For Each row As DataRow In dt.Rows
            serial += 1

            dict.Add(serial, row.Item("Class"))
        Next

        For Each entry As KeyValuePair(Of Integer, String) In dict
            Dim dr = dtbl.NewRow()
            dr.Item("text") = entry.Value
            dr.Item("value") = entry.Key
            dtbl.Rows.Add(dr)
        Next
        cmbClass.DataSource = dtbl
        ' The handler is detached while the display and value members are set, and attached again
        ' before SelectedValue = 0, so selecting the first entry is what triggers the first load
        ' of students and results.
        RemoveHandler cmbClass.SelectedIndexChanged, AddressOf Me.cmbClass_SelectedIndexChanged
        cmbClass.DisplayMember = "text"
        cmbClass.ValueMember = "value"
        AddHandler cmbClass.SelectedIndexChanged, AddressOf Me.cmbClass_SelectedIndexChanged
        cmbClass.SelectedValue = 0

    End Sub

    Private Sub cmbClass_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbClass.SelectedIndexChanged
        Cursor = Cursors.WaitCursor

        LoadClassResults()
        Cursor = Cursors.Default

    End Sub

    Private Sub LoadClassResults()
        Cursor = Cursors.WaitCursor

        ' select cmbClass
        RemoveHandler cmbStudent.SelectedIndexChanged, AddressOf Me.cmbStudent_SelectedIndexChanged
        ' Detaching the student handler keeps rebinding cmbStudent from running
        ' LoadResults_Students; the class results are loaded explicitly next instead.
        LoadcmbStudents()
        AddHandler cmbStudent.SelectedIndexChanged, AddressOf Me.cmbStudent_SelectedIndexChanged

        LoadResults_Class()

        Cursor = Cursors.Default

    End Sub


    ''' <summary>
    ''' Each student's key is the AM converted to an integer, so an AM of "0123" is stored under
    ''' 123. Key 0 is the "all students" entry.
    ''' </summary>
    Private Sub LoadcmbStudents()
        Cursor = Cursors.WaitCursor

        Dim dtbl As New DataTable
        dtbl.Columns.Add("text", Type.GetType("System.String"))
        dtbl.Columns.Add("value", Type.GetType("System.Int32"))
        Dim serial As Integer = 0
        Dim dict As New Dictionary(Of Integer, String) From {
    {serial, "Όλοι οι Μαθητές"}
}
        Dim dt As DataTable
        Dim sql As String
        ' SelectedItem(1) reads the value column of the bound row; 0 is the "all classes" entry,
        ' which lists students from every class.
        If cmbClass.SelectedItem(1) = 0 Then 'αν επιλέγεται το πρώτο στοιχείο της αναπτυσόμενης λίσταας, όλα τα στοιχεία 
            sql = "SELECT DISTINCT AM, LastName, FirstName, Class FROM Students JOIN StudentChoices ON Students.StudentID=StudentChoices.StudentID ORDER BY LastName, FirstName, AM"
        Else
            ' Doubling single quotes keeps a class name containing an apostrophe inside the SQL
            ' string literal.
            Dim Selected_Class = Replace(cmbClass.Text, "'", "''")
            sql = "SELECT DISTINCT AM, LastName, FirstName, Class FROM Students JOIN StudentChoices ON Students.StudentID=StudentChoices.StudentID WHERE Class='" & Selected_Class & "' ORDER BY LastName, FirstName, AM"
        End If

        dt = RunSqlAccessR(sql, -10, 0)
        For Each row As DataRow In dt.Rows
            serial = CInt(row.Item("AM"))
            ' A repeated key shows the message and keeps only the first student. An AM that
            ' converts to 0 also lands here, because it collides with the "all" entry.
            If dict.ContainsKey(serial) Then
                MessageBox.Show("Υπάρχουν μαθητές με τον ίδιο αριθμό μητρώου. Παρακαλώ ενημερώστε τον διαχειριστή του συστήματος.",
                                "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification, False)
            Else
                dict.Add(serial, row.Item("AM") & " " & row.Item("LastName") & " " & row.Item("FirstName") & " " & row.Item("Class"))

            End If
        Next

        For Each entry As KeyValuePair(Of Integer, String) In dict
            Dim dr = dtbl.NewRow()
            dr.Item("text") = entry.Value
            dr.Item("value") = entry.Key
            dtbl.Rows.Add(dr)
        Next
        cmbStudent.DataSource = dtbl
        cmbStudent.DisplayMember = "text"
        cmbStudent.ValueMember = "value"

        cmbStudent.SelectedValue = 0
        Cursor = Cursors.Default

    End Sub

    Private Sub LoadResults_Class() '<----φορτώνει στον DataGridView τα αποτελέσματα ενός επιλεγμένου Τμήματος

        ' Clearing the grid first fires DataSourceChanged, which resets both counts to 0. With
        ' "all classes" selected, the grid stays empty.
        dgvResults.DataSource = Nothing
        If cmbClass.SelectedItem(1) <> 0 Then

            Dim selected_Class = Replace(cmbClass.Text, "'", "''")

            ' Matches timetable rows whose TmSynd is either one of the choices of students in the
            ' class, or, through the UNION, the class name itself. Students are matched by the
            ' last AM_Length characters of their AM.
            Dim sql As String = "/****** Script for SelectTopNRows command from SSMS  ******/
SELECT DISTINCT 
	[TeacherName] AS [Ονοματεπώνυμο Καθηγητή]
 
      ,[Subject] AS Μάθημα

      
  FROM [TimeTable]
  WHERE TmSynd IN (SELECT [Choice]
  FROM [StudentChoices]
  WHERE StudentID IN (  Select StudentID From Students
  Where RIGHT(AM," & AM_Length & ") IN (SELECT [AM]
      
  FROM [Students]
  WHERE Class='" & selected_Class & "'))
  UNION
  SELECT Class FROM Students
  WHERE StudentID IN (  Select StudentID From Students
  Where RIGHT(AM," & AM_Length & ") IN (SELECT [AM]
      
  FROM [Students]
  WHERE Class='" & selected_Class & "')))
  ORDER BY Subject, TeacherName"
            Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)
            dgvResults.DataSource = dt
            dgvResults.AutoResizeColumns()

        End If

    End Sub

    Private Sub cmbStudent_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbStudent.SelectedIndexChanged
        LoadResults_Students()
    End Sub

    Private Sub LoadResults_Students() '<----φορτώνει στον DataGridView τα αποτελέσματα ενός επιλεγμένου Μαθητή

        dgvResults.DataSource = Nothing
        ' The student's value is the numeric AM from the list. The query casts the rightmost
        ' AM_Length characters of each AM to BIGINT, so leading zeros do not prevent a match.
        If cmbStudent.SelectedItem(1) <> 0 Then

            Dim selected_StudentID_Text As String = cmbStudent.SelectedItem(1)

            Dim sql As String = "/****** Script for SelectTopNRows command from SSMS  ******/
SELECT DISTINCT 
	[TeacherName] AS [Ονοματεπώνυμο Καθηγητή]
 
      ,[Subject] AS Μάθημα

      
  FROM [TimeTable]
  WHERE TmSynd IN (SELECT [Choice]
  FROM [StudentChoices]
  WHERE StudentID IN (  SELECT DISTINCT StudentID
     
	  
  FROM [Students]
    WHERE CAST(RIGHT(AM," & AM_Length & ") AS BIGINT)=" & selected_StudentID_Text & ")
  UNION
  SELECT Class FROM Students
  WHERE StudentID IN (SELECT DISTINCT StudentID
     
	  
  FROM [Students]
    WHERE CAST(RIGHT(AM," & AM_Length & ") AS BIGINT)=" & selected_StudentID_Text & "))
  ORDER BY Subject, TeacherName"
            Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)
            dgvResults.DataSource = dt
            dgvResults.AutoResizeColumns()
        Else
            ' When "all students" is selected, the grid shows the current class's results instead.
            LoadResults_Class()
        End If

    End Sub

    Private Sub cmdExportToExcel_Click(sender As Object, e As EventArgs) Handles cmdExportToExcel.Click
        ' Exports whatever rows the grid currently shows, whether class or student results.
        ExportDGVtoExcel(dgvResults)
    End Sub

    ''' <summary>
    ''' Counts distinct values by the Greek column aliases, so both queries must keep those alias
    ''' names. A cleared grid gives a null table and counts of 0.
    ''' </summary>
    Private Sub dgvResults_DataSourceChanged(sender As Object, e As EventArgs) Handles dgvResults.DataSourceChanged
        Dim dt As DataTable
        dt = CType(dgvResults.DataSource, DataTable)

        If IsNothing(dt) Then

            lblTeacherCount.Text = 0
            lblSubjectCount.Text = 0

        Else

            Dim _teacherCount As Integer = (From sql In dt.AsEnumerable()
                                            Select sql.Field(Of String)("Ονοματεπώνυμο Καθηγητή")).Distinct().Count()

            Dim _subjectCount As Integer = (From sql In dt.AsEnumerable()
                                            Select sql.Field(Of String)("Μάθημα")).Distinct().Count()


            lblTeacherCount.Text = _teacherCount
            lblSubjectCount.Text = _subjectCount

        End If

    End Sub
End Class
