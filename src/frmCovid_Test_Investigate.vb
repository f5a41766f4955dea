''' <summary>
''' Lists students whose test expiry date falls before the chosen date, or who have none, joined to
''' the timetable for that date's weekday. The presence check box, the period box and the date
''' picker all lead into FilldgvResult, which builds and runs the query and binds the grid. The form
''' load does the same through the date handler. With presence checked, the query is limited to one
''' period and to students not recorded absent. Each row is then checked again against Absence
''' records and longer-AM timetable entries, which may overwrite its room and teacher or drop it.
''' </summary>
Public Class frmCovid_Test_Investigate
    Private Sub chkPresent_CheckedChanged(sender As Object, e As EventArgs) Handles chkPresent.CheckedChanged
        ' Checking presence enables the period box. It fills the box from FrmLogin.CalcPeriod only
        ' when the box doesn't already hold a number, and assigning the text raises
        ' txtPeriod_TextChanged, which loads the grid.
        If chkPresent.Checked Then
            txtPeriod.Enabled = True
            If Not IsNumeric(txtPeriod.Text) Then
                Dim iPeriod As Integer = FrmLogin.CalcPeriod
                txtPeriod.Text = iPeriod
            End If
        Else
            txtPeriod.Enabled = False
        End If
        ' Reloads in both states, because the shape of the query depends on the check box.
        dtpExpiryDate_ValueChanged(Nothing, Nothing)
    End Sub

    Private Sub txtPeriod_TextChanged(sender As Object, e As EventArgs) Handles txtPeriod.TextChanged
        ' Non-numeric text, such as an empty box while typing, leaves the grid as it was.
        If IsNumeric(txtPeriod.Text) Then
            ' Int rounds down, so "3.7" gives period 3.
            Dim iPeriod As Integer = Int(txtPeriod.Text)
            Dim stDte As String = dtpExpiryDate.Value.ToString("yyyy/MM/dd")
            FilldgvResult(iPeriod, stDte)
        End If
    End Sub
    Private Sub FilldgvResult(iPeriod As Integer, stDte As String)

        Cursor = Cursors.WaitCursor

        ' Unbinds first so the grid shows no stale rows while the queries run.
        dgvResult.DataSource = Nothing
        Dim st As String
        ' With presence checked, the room, teacher and period columns are selected and the period
        ' and Absence filters apply. Otherwise only the expiry-date filter and the weekday join
        ' apply.
        If chkPresent.Checked Then
            st = "
SELECT DISTINCT AM AS ΑΜ,LastName AS Επώνυμο,FirstName AS Όνομα,Class AS Τμήμα,Room AS Αίθουσα,TeacherName AS Καθηγητής,Period AS Περίοδος,CONVERT(varchar, ExpiryDate,103) AS [Τελευταία Ημερομηνία ισχύος του Safe Pass],ct_RegDate AS [Ημ. Ενημέρωσης],ct_TeacherName  AS [Ενημερώθηκε από]FROM [COVID_Test]
  RIGHT JOIN Students ON StudentAM=AM 
  JOIN StudentChoices ON Students.StudentID=StudentChoices.StudentID
  JOIN TimeTable ON TimeTable.TmSynd=Class OR TimeTable.TmSynd=Choice
  WHERE (ExpiryDate<'" & stDte & "' or ExpiryDate is null) and Period=" & iPeriod & " AND Day='" & GetDayNameByDate(stDte) & "' and len(am)<=" & AM_Length & " and am<>" & AM_Kanenas &
  " AND Students.StudentID NOT IN (SELECT StudentID FROM Absence WHERE AbDate='" & stDte & "' And Period=" & iPeriod & ")
  ORDER By Class, LastName, FirstName"
        Else
            st = "SELECT DISTINCT AM AS ΑΜ,LastName AS Επώνυμο,FirstName AS Όνομα,Class AS Τμήμα,CONVERT(varchar, ExpiryDate,103) AS [Τελευταία Ημερομηνία ισχύος του Safe Pass],ct_RegDate AS [Ημ. Ενημέρωσης],ct_TeacherName  AS [Ενημερώθηκε από]FROM [COVID_Test]
  RIGHT JOIN Students ON StudentAM=AM 
  JOIN StudentChoices ON Students.StudentID=StudentChoices.StudentID
  JOIN TimeTable ON TimeTable.TmSynd=Class OR TimeTable.TmSynd=Choice
  WHERE (ExpiryDate<'" & stDte & "' or ExpiryDate is null) and len(am)<=" & AM_Length & " and am<>" & AM_Kanenas & "  AND Day='" & GetDayNameByDate(stDte) &
  "'
  ORDER By Class, LastName, FirstName"
        End If

        Dim dt As DataTable = RunSqlAccessR(st, -10, 0)
        If chkPresent.Checked Then
            ' Iterates a copy because rows of dt are removed inside the loop, which would break
            ' enumeration of dt.Rows itself.
            Dim dtDupl As DataTable = dt.Copy
            For Each dr As DataRow In dtDupl.Rows
                Dim iAM As String = dr("ΑΜ")
                ' Doubles single quotes so the AM can sit inside the SQL string literals below.
                Dim stAMLiteral As String = Replace(iAM, "'", "''")

                st = "SELECT Class FROM Students JOIN StudentChoices ON Students.StudentID=StudentChoices.StudentID 
WHERE Students.AM='" & stAMLiteral & "' AND Class IN (SELECT DISTINCT [TmSynd] FROM [Absence] WHERE AbDate='" & stDte & "' AND Period=" & iPeriod & ")
UNION
SELECT Choice FROM StudentChoices JOIN Students  ON Students.StudentID=StudentChoices.StudentID
WHERE Students.AM='" & stAMLiteral & "' AND Choice IN (SELECT DISTINCT [TmSynd] FROM [Absence] WHERE AbDate='" & stDte & "' AND Period=" & iPeriod & ")"
                Dim dtStDetails As DataTable = RunSqlAccessR(st, -10, 0)
                Dim bClass1 As Boolean = False
                Dim bClass2 As Boolean = False
                ' bClass1 is set when none of the student's class or choice groups has an Absence
                ' record for this date and period. Such a student is removed below.
                If dtStDetails.Rows.Count = 0 Then bClass1 = True

                ' Looks up timetable entries for a longer AM whose rightmost AM_Length characters
                ' equal this AM.
                st = "SELECT Class, Room AS Αίθουσα,TeacherName AS Καθηγητής FROM Students 
JOIN TimeTable on Class=TmSynd
WHERE RIGHT(Students.AM," & AM_Length & ")='" & stAMLiteral & "'  AND LEN(AM)>" & AM_Length & " AND Day='" & GetDayNameByDate(stDte) & "' AND Period=" & iPeriod
                Dim DTrooms As DataTable = RunSqlAccessR(st, -10, 0)

                ' When such an entry exists, its first row's room and teacher overwrite every dt
                ' row with this AM. bClass2 is then set if that longer-AM class has no Absence
                ' record for the date and period.
                If DTrooms.Rows.Count > 0 Then
                    Dim drsTMP = dt.Select("ΑΜ=" & iAM)
                    For Each drTMP As DataRow In drsTMP
                        drTMP("Αίθουσα") = DTrooms.Rows(0)("Αίθουσα")
                        drTMP("Καθηγητής") = DTrooms.Rows(0)("Καθηγητής")
                    Next

                    st = "SELECT DISTINCT [TmSynd] FROM [Absence] WHERE AbDate='" & stDte & "' AND Period=" & iPeriod & " AND TmSynd IN (" &
                          "SELECT Class FROM Students 
WHERE RIGHT(Students.AM," & AM_Length & ")='" & stAMLiteral & "' AND Class IN (SELECT DISTINCT [TmSynd] FROM TimeTable WHERE Day='" & GetDayNameByDate(stDte) & "' AND Period=" & iPeriod & ") AND LEN(AM)>" & AM_Length & ")"
                    dtStDetails = RunSqlAccessR(st, -10, 0)
                    If dtStDetails.Rows.Count = 0 Then bClass2 = True
                End If
                ' Either flag drops every row of this AM. dt.Select returns an array, so removing
                ' rows from dt while looping over it works.
                If bClass1 Or bClass2 Then
                    Dim drsTMP = dt.Select("ΑΜ=" & iAM)
                    For Each drTMP As DataRow In drsTMP
                        dt.Rows.Remove(drTMP)
                    Next
                End If
            Next
        End If

        dgvResult.DataSource = dt
        ' The count is taken after the removals above.
        lblTotalStudents.Text = dgvResult.Rows.Count

        dgvResult.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        Cursor = Cursors.Default
    End Sub
    Private Sub dtpExpiryDate_ValueChanged(sender As Object, e As EventArgs) Handles dtpExpiryDate.ValueChanged
        ' Non-numeric text gives period 0, leaving the text box as it is. Without the presence
        ' filter, the period is not used in the query.
        Dim iPeriod As Integer = 0
        If IsNumeric(txtPeriod.Text) Then
            iPeriod = Int(txtPeriod.Text)
        End If
        Dim stDte = dtpExpiryDate.Value.ToString("yyyy/MM/dd")
        FilldgvResult(iPeriod, stDte)
    End Sub

    Private Sub btnExport2Excel_Click(sender As Object, e As EventArgs) Handles btnExport2Excel.Click
        ExportDGVtoExcel(dgvResult)
    End Sub

    Private Sub frmCovid_Test_Investigate_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        dtpExpiryDate_ValueChanged(Nothing, Nothing)
    End Sub
End Class
