' Builds the student's activity list as RTF and handles moving to the next or previous classmate,
' enlarging the photo, and hiding the photo on resize. LoadActivities finds Activities rows whose
' ActAM text contains the student's AM. It groups them by category in date order and writes the
' result into rtxtActivities. The two link handlers share the StudentID field: each reads the
' current student's class roster sorted by last and first name, sets StudentID to a neighbour and
' calls LoadStudent. The photo handlers only change the size, position and visibility of
' pbStudentImage.
Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Win32

Partial Public Class frmStudentProfile
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Receives the RTF document built by LoadActivities; its contents are replaced as a whole on
    ''' every call.
    ''' </summary>
    Friend WithEvents rtxtActivities As System.Windows.Forms.RichTextBox

    Private Sub LoadActivities()
        Me.Cursor = Cursors.WaitCursor
        Dim SqlCmd As String
        Dim ActivityIndexes() As Integer
        Dim ActivityResults As DataTable
        Dim sbStudentActivities As New System.Text.StringBuilder
        ' A matching student row is required, because Rows(0) is read without checking the row
        ' count.
        SqlCmd = "SELECT AM, Class FROM Students WHERE StudentID=" & Val(StudentID)
        Dim sqlResults As DataTable = RunSqlAccessR(SqlCmd, -10, 0)
        Dim StudentAM As String = sqlResults.Rows(0)("AM")
        Dim StudentClass As String = sqlResults.Rows(0)("Class")
        SqlCmd = "SELECT AM FROM Students WHERE Class='" & Replace(StudentClass, "'", "''") & "'"
        Dim sqlResultsClass As DataTable = RunSqlAccessR(SqlCmd, -10, 0)
        ' Wrapping the AM in commas makes the LIKE pattern match only where the AM sits between
        ' commas in ActAM. For example, AM "12" becomes ",12,", so "%,12,%" does not match an
        ' entry ",112,".
        If StudentAM.Length < AM_Length Then StudentAM = "," & StudentAM & ","
        ' Single quotes are doubled so the AM stays inside the SQL string literal.
        SqlCmd = "SELECT [ActivityID], [ActName],[ActDesc],[ActPeriod],[ActDate],[ActTmSynd],[ActAM],[ActRpt],[ActRptText],[ActRptString],[ActTeacherName],[ActSupervisor],[ActCategory],[NonSchoolTime], IncludeInDDK FROM [Activities] WHERE  ActAM LIKE '%" & Replace(StudentAM, "'", "''") & "%'"
        ActivityResults = RunSqlAccessR(SqlCmd, -10, 0)
        'Δημιουργία πίνακα με τους δείκτες των δραστηριοτήτων στις οποίες συμμετείχε το συγκεκριμένο τμήμα
        ActivityIndexes = Nothing
        For Each sqlRes As DataRow In ActivityResults.Rows()
            ' This count covers the whole table, so it is always true inside the loop. Every
            ' returned ActivityID is collected, and ActivityIndexes stays Nothing only when the
            ' query returned no rows.
            If (From sqlRow As DataRow In ActivityResults Select sqlRow).Count > 0 Then
                ' Grows the array by one each pass: Nothing becomes a one-element array, and a
                ' length of n becomes n+1, leaving the new last slot for the ID.
                ReDim Preserve ActivityIndexes(If(IsNothing(ActivityIndexes), 0, ActivityIndexes.Length))
                ActivityIndexes(ActivityIndexes.Length - 1) = sqlRes("ActivityID")
            End If
        Next sqlRes
        If Not IsNothing(ActivityIndexes) Then
            Dim ActGroupCt As String = ""
            ' Rows are sorted by ActDate before grouping. Groups therefore come out in the order
            ' of each category's earliest activity, and rows inside a group keep date order. The
            ' final From flattens the groups back into one sequence with the rows of each category
            ' next to each other.
            Dim sqlGroup = From sqlRes In ActivityResults.AsEnumerable()
                           Where ActivityIndexes.Contains(CInt(sqlRes("ActivityID")))
                           Order By sqlRes("ActDate")
                           Group By ActCategory = sqlRes("ActCategory") Into Group
                           From sqlActivities In Group
                           Select
                           ActName = sqlActivities("ActName"),
                           ActDesc = sqlActivities("ActDesc"),
                           ActPeriod = sqlActivities("ActPeriod"),
                           ActDate = sqlActivities("ActDate"),
                           ActTmSynd = sqlActivities("ActTmSynd"),
                           ActAM = sqlActivities("ActAM"),
                           ActRpt = sqlActivities("ActRpt"),
                           ActRptText = sqlActivities("ActRptText"),
                           ActRptString = sqlActivities("ActRptString"),
                           ActTeacherName = sqlActivities("ActTeacherName"),
                           ActSupervisor = sqlActivities("ActSupervisor"),
                           ActCategory = sqlActivities("ActCategory"),
                           NonSchoolTime = sqlActivities("NonSchoolTime")
            If sqlGroup.Count > 0 Then
                sbStudentActivities.Append("{\fs24\b \ul Δραστηριότητες στις οποίες συμμετείχε ο/η μαθητής/τρια: \ul0 \b0\par").AppendLine()
                For Each sqlResult In sqlGroup
                    ' Categories are contiguous after grouping, so each category heading is
                    ' written once, when the category changes. The "Άλλη δραστηριότητα" category
                    ' never gets a heading.
                    If sqlResult.ActCategory <> "Άλλη δραστηριότητα" And sqlResult.ActCategory <> ActGroupCt Then
                        ActGroupCt = sqlResult.ActCategory
                        sbStudentActivities.Append("{\fs22\b   " & sqlResult.ActCategory & "\b0" & "\par").AppendLine()
                    End If
                    ' Items of the "Άλλη δραστηριότητα" category are not indented. The date is
                    ' parsed from the first ten characters of its string form and shown as day
                    ' name plus dd/MM/yyyy. Supervisor and description are appended only when they
                    ' are not empty.
                    sbStudentActivities.Append((If(sqlResult.ActCategory <> "Άλλη δραστηριότητα", "\fs20      ", "\fs20") & "   - " & sqlResult.ActName & " - " & CDate(Strings.Left(CStr(sqlResult.ActDate), 10)).ToString("ddd. dd/MM/yyyy") & (If(sqlResult.ActSupervisor = "", "", " - " & sqlResult.ActSupervisor)) & (If(sqlResult.ActDesc = "", "", " - " & sqlResult.ActDesc)) & "\par")).AppendLine()
                Next
            End If
        Else
            ' The same query and layout are used here, without the ID filter and with a header
            ' that is not underlined. When ActivityResults is empty, nothing is appended and the
            ' box gets an empty RTF document.
            Dim ActGroupCt As String = ""
            Dim sqlGroup = From sqlRes In ActivityResults.AsEnumerable()
                           Order By sqlRes("ActDate")
                           Group By ActCategory = sqlRes("ActCategory") Into Group
                           From sqlActivities In Group
                           Select
                           ActName = sqlActivities("ActName"),
                           ActDesc = sqlActivities("ActDesc"),
                           ActPeriod = sqlActivities("ActPeriod"),
                           ActDate = sqlActivities("ActDate"),
                           ActTmSynd = sqlActivities("ActTmSynd"),
                           ActAM = sqlActivities("ActAM"),
                           ActRpt = sqlActivities("ActRpt"),
                           ActRptText = sqlActivities("ActRptText"),
                           ActRptString = sqlActivities("ActRptString"),
                           ActTeacherName = sqlActivities("ActTeacherName"),
                           ActSupervisor = sqlActivities("ActSupervisor"),
                           ActCategory = sqlActivities("ActCategory"),
                           NonSchoolTime = sqlActivities("NonSchoolTime")
            If sqlGroup.Count > 0 Then
                sbStudentActivities.Append("{\fs24\b Δραστηριότητες στις οποίες συμμετείχε ο/η μαθητής/τρια: \b0\par").AppendLine()
                For Each sqlResult In sqlGroup
                    If sqlResult.ActCategory <> "Άλλη δραστηριότητα" And sqlResult.ActCategory <> ActGroupCt Then
                        ActGroupCt = sqlResult.ActCategory
                        sbStudentActivities.Append("{\fs22\b   " & sqlResult.ActCategory & "\b0" & "\par").AppendLine()
                    End If
                    sbStudentActivities.Append((If(sqlResult.ActCategory <> "Άλλη δραστηριότητα", "\fs20      ", "\fs20") & "   - " & sqlResult.ActName & " - " & CDate(Strings.Left(CStr(sqlResult.ActDate), 10)).ToString("ddd. dd/MM/yyyy") & (If(sqlResult.ActSupervisor = "", "", " - " & sqlResult.ActSupervisor)) & (If(sqlResult.ActDesc = "", "", " - " & sqlResult.ActDesc)) & "\par")).AppendLine()
                Next
            End If
        End If
        ' The header declares ANSI code page 1253 (Greek) for the document built above.
        rtxtActivities.Rtf = "{\rtf1\ansi\ansicpg1253\deff0\deflang1033" & sbStudentActivities.ToString & "}"
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub llblNextStudent_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llblNextStudent.LinkClicked
        ' The subquery limits the list to the current student's class. The name order defines what
        ' counts as the next student.
        Dim sqlCmd = "SELECT [StudentID], [AM], [LastName], [FirstName] " & _
                                              "FROM Students " & _
                                              "WHERE [Class] IN (SELECT [Class] FROM Students WHERE StudentID=" & Val(StudentID) & ") Order By LastName, FirstName"
        Dim sqlResults As DataTable = RunSqlAccessR(sqlCmd, -10, 0)
        Dim blnStudentFound As Boolean = False
        ' The flag is set when the current student is seen, so the following row is loaded. When
        ' the current student is the last row, the loop ends and nothing changes.
        For Each sqlRes As DataRow In sqlResults.Rows
            If blnStudentFound Then
                StudentID = sqlRes("StudentID")
                LoadStudent()
                Exit For
            End If
            ' StudentID and the column value are compared late-bound, because Option Strict is
            ' Off.
            If StudentID = sqlRes("StudentID") Then
                blnStudentFound = True
            End If
        Next
    End Sub

    Private Sub llblPrevStudent_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llblPrevStudent.LinkClicked
        Dim sqlCmd = "SELECT [StudentID], [AM], [LastName], [FirstName] " &
                      "FROM Students " &
                      "WHERE [Class] IN (SELECT [Class] FROM Students WHERE StudentID=" & Val(StudentID) & ") Order By LastName, FirstName"
        Dim sqlResults As DataTable = RunSqlAccessR(sqlCmd, -10, 0)
        Dim blnStudentFound As Boolean = False
        ' Holds the latest row that is not the current student, which is the one just above it in
        ' name order.
        Dim prevStudent As DataRow = Nothing
        For Each sqlRes As DataRow In sqlResults.Rows
            ' When the previous pass found the current student, the row remembered before it is
            ' loaded. If the current student is the first row, prevStudent is Nothing and nothing
            ' happens.
            If blnStudentFound And Not IsNothing(prevStudent) Then
                StudentID = prevStudent("StudentID")
                LoadStudent()
                Exit For
            End If
            If StudentID = sqlRes("StudentID") Then
                blnStudentFound = True
            Else
                blnStudentFound = False
                prevStudent = sqlRes
            End If
        Next
        ' Repeats the test after the loop, which catches a current student in the last row,
        ' because no later pass reaches the check at the top.
        If blnStudentFound And Not IsNothing(prevStudent) Then
            StudentID = prevStudent("StudentID")
            LoadStudent()
        End If
    End Sub

    Private Sub pbStudentImage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbStudentImage.Click
        ' Toggles between 160x213 and 480x639, three times the size. Moving Left by 320 keeps the
        ' right edge fixed: with Left L, the right edge stays at L+160 in both states.
        If pbStudentImage.Width < 200 Then
            pbStudentImage.Width = 480
            pbStudentImage.Left -= 320
            pbStudentImage.Height = 639
        Else
            pbStudentImage.Width = 160
            pbStudentImage.Left += 320
            pbStudentImage.Height = 213
        End If
    End Sub

    Private Sub frmStudentProfile_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        'Μετακίνηση του αντικειμένου pbStudentImage ώστε να μην επικαλύπτει με το Label17
        If Label17.Left + Label17.Width > pbStudentImage.Left Then
            pbStudentImage.Visible = False
        Else
            pbStudentImage.Visible = True
        End If
    End Sub
End Class
