' Shows, in a rich-text box, the activities the student selected in the grid attended, split into
' those the whole class of the selected class row took part in and the rest. The selection handler
' first reads every student number of the class and the student's non-absent activities from
' Access. It then keeps the IDs of activities whose comma-separated participant list holds every
' class member. Finally it builds RTF in a StringBuilder, grouped under main and secondary
' category headings. Changing the show-all checkbox re-runs the form's load handler instead.
#Region "Imports"

Imports System.Text

#End Region

Partial Public Class FrmDDK
    Inherits System.Windows.Forms.Form

    Private Sub DgvStudents_SelectionChanged(sender As System.Object, e As System.EventArgs) Handles dgvStudents.SelectionChanged

        ' The wait cursor is set back to the default only at the end, after either branch has run.
        Cursor = Cursors.WaitCursor

        ' With no current row, for example while the grid is cleared or rebound, the label and the
        ' RTF box are emptied instead.
        If IsNothing(dgvStudents.CurrentRow) = False Then

            Dim sql As String
            Dim sqlRes As DataTable
            Dim sqlRes2 As DataTable
            Dim hasActivities As Boolean

            Dim AM As String = dgvStudents.CurrentRow.Cells("AM").Value
            Dim currClass As String = dgvClasses.CurrentRow.Cells("Τμήμα").Value

            Dim rtxt As New StringBuilder()

            Dim actIDs() As Integer

            lblStudentName.Text = "Δραστηριότητες στις οποίες συμμετείχε ο/η μαθητής/τρια: " & dgvStudents.CurrentRow.Cells("Επίθετο").Value & " " & dgvStudents.CurrentRow.Cells("Όνομα").Value

            ' Single quotes in the class name are doubled so the name stays one SQL string
            ' literal.
            sql = "SELECT AM FROM Students WHERE Class='" & Replace(currClass, "'", "''") & "'"
            sqlRes2 = RunSqlAccessR(sql)

            ' Val turns the student number into a number for the query, so a non-numeric value
            ' gives 0. Rows the student was marked absent for are excluded by actAbscent=0.
            sql = "SELECT [ActivityID], [ActName],[ActDesc],[ActPeriod],[ActDate],[ActTmSynd],[ActAM],[ActRpt],[ActRptText],[ActRptString],[ActTeacherName],[ActSupervisor],[ActCategory],[NonSchoolTime], IncludeInDDK, Activity_MainName, Activity_SecondaryName " _
            & "FROM [Activities] " _
            & "JOIN Activities_Categories ON ActCategoryID=Activities_CategoryID WHERE  " _
            & "[ActivityID] IN (SELECT [ActivityID] FROM Activities_ActAM WHERE actAbscent=0 AND ActAM=" & Val(AM) & ")"

            sqlRes = RunSqlAccessR(sql)

            ''''' Επεξεργασία εγγραφών

            actIDs = Nothing

            For Each dr As DataRow In sqlRes.Rows

                ' True when no class member is missing from this activity's ActAM list. For
                ' example, with class members 101 and 102 and ActAM "101,102,105", nothing is
                ' missing and the count is 0. With an empty class the count is also 0, so every
                ' activity qualifies. Matching is exact string matching on the split entries.
                hasActivities = (From sqlRes3 In sqlRes2
                                 Where Not Split(dr!ActAM, ",").Contains(CStr(sqlRes3!AM))
                                 Select sqlRes3).Count() = 0

                If hasActivities Then
                    ' Grows the array by one each time: from Nothing to length 1 (upper bound 0),
                    ' then from length 1 to length 2, and so on. The last slot then takes the new
                    ' ID.
                    ReDim Preserve actIDs(If(IsNothing(actIDs), 0, actIDs.Length))
                    actIDs(actIDs.Length - 1) = dr!ActivityID
                End If
            Next

            ' actIDs stays Nothing when none of the activities had the whole class taking part.
            If IsNothing(actIDs) = False Then

                Dim oldMainName As String = ""
                Dim oldSecName As String = ""

                rtxt.Append("{\fs24\b \ul Δραστηριότητες στις οποίες συμμετείχε ολόκληρο το τμήμα: \ul0 \b0 \par ").AppendLine()

                ' Sorting by date before grouping puts groups in order of their earliest activity
                ' and keeps activities within a group in date order. Flattening the groups back
                ' out keeps equal category names next to each other for the heading checks below.
                Dim ActNames = From o In sqlRes Where actIDs.Contains(CInt(o!ActivityID)) Order By o!ActDate _
                               Group By o!Activity_MainName, o!Activity_SecondaryName Into Group _
                               From g In Group _
                               Select g!ActName, g!ActDesc, g!ActPeriod, g!ActDate, g!ActTmSynd, g!ActAM, g!ActRpt, g!ActRptText, g!ActRptString, g!ActTeacherName, g!ActSupervisor, g!ActCategory, g!NonSchoolTime, g!Activity_MainName, g!Activity_SecondaryName

                For Each ActName In ActNames

                    ' Headings for "Άλλη δραστηριότητα" are never printed. Comparing with the last
                    ' name printed writes each heading once per run of equal names within its category.
                    If (ActName.Activity_MainName <> "Άλλη δραστηριότητα") And (ActName.Activity_MainName <> oldMainName) Then
                        oldMainName = ActName.Activity_MainName
                        oldSecName = ""
                        rtxt.Append("{\fs22\b   " & ActName.Activity_MainName & " \b0 \par ").AppendLine()
                    End If

                    If (ActName.Activity_SecondaryName <> "Άλλη δραστηριότητα") And (ActName.Activity_SecondaryName <> oldSecName) Then
                        oldSecName = ActName.Activity_SecondaryName
                        rtxt.Append("{\fs22\b      " & ActName.Activity_SecondaryName & "\b0" & "\par").AppendLine()
                    End If

                    ' The entry is indented unless it is under the unheaded "Άλλη δραστηριότητα"
                    ' main name. Only the first 10 characters of ActDate are parsed as a date,
                    ' shown with a short weekday name. Supervisor and description are appended
                    ' only when non-empty.
                    rtxt.Append(If(ActName.Activity_MainName <> "Άλλη δραστηριότητα", "\fs20      ", "\fs20") & "   - " & ActName.ActName & " - " & CDate(Strings.Left(ActName.ActDate, 10)).ToString("ddd. dd/MM/yyyy") & If(ActName.ActSupervisor = "", "", " - " & ActName.ActSupervisor) & If(ActName.ActDesc = "", "", " - " & ActName.ActDesc) & "\par").AppendLine()
                Next

            End If

            ' The second section holds the activities not attended by the whole class. It is
            ' written only when there is at least one such activity, so its heading never appears
            ' alone.
            If IsNothing(actIDs) = False Then

                Dim oldMainName As String = ""
                Dim oldSecName As String = ""

                Dim ActNames = From o In sqlRes Where Not actIDs.Contains(CInt(o!ActivityID)) Order By o!ActDate _
                               Group By o!Activity_MainName, o!Activity_SecondaryName Into Group _
                               From g In Group _
                               Select g!ActName, g!ActDesc, g!ActPeriod, g!ActDate, g!ActTmSynd, g!ActAM, g!ActRpt, g!ActRptText, g!ActRptString, g!ActTeacherName, g!ActSupervisor, g!ActCategory, g!NonSchoolTime, g!Activity_MainName, g!Activity_SecondaryName

                If ActNames.Count > 0 Then

                    rtxt.Append("{\fs24\b \ul Δραστηριότητες στις οποίες συμμετείχε ο/η μαθητής/τρια: \ul0 \b0 \par ").AppendLine()

                    For Each ActName In ActNames

                        If (ActName.Activity_MainName <> "Άλλη δραστηριότητα") And (ActName.Activity_MainName <> oldMainName) Then
                            oldMainName = ActName.Activity_MainName
                            oldSecName = ""
                            rtxt.Append("{\fs22\b   " & ActName.Activity_MainName & "\b0" & "\par").AppendLine()
                        End If

                        If (ActName.Activity_SecondaryName <> "Άλλη δραστηριότητα") And (ActName.Activity_SecondaryName <> oldSecName) Then
                            oldSecName = ActName.Activity_SecondaryName
                            rtxt.Append("{\fs22\b      " & ActName.Activity_SecondaryName & "\b0" & "\par").AppendLine()
                        End If

                        rtxt.Append(If(ActName.Activity_MainName <> "Άλλη δραστηριότητα", "\fs20      ", "\fs20") & "   - " & ActName.ActName & " - " & CDate(Strings.Left(ActName.ActDate, 10)).ToString("ddd. dd/MM/yyyy") & If(ActName.ActSupervisor = "", "", " - " & ActName.ActSupervisor) & If(ActName.ActDesc = "", "", " - " & ActName.ActDesc) & "\par").AppendLine()
                    Next

                End If

            Else

                ' With no whole-class activities, every attended activity is listed under the
                ' student heading, using the same grouping and heading rules.
                Dim oldMainName As String = ""
                Dim oldSecName As String = ""

                Dim ActNames = From o In sqlRes Order By o!ActDate _
                               Group By o!Activity_MainName, o!Activity_SecondaryName Into Group _
                               From g In Group _
                               Select g!ActName, g!ActDesc, g!ActPeriod, g!ActDate, g!ActTmSynd, g!ActAM, g!ActRpt, g!ActRptText, g!ActRptString, g!ActTeacherName, g!ActSupervisor, g!ActCategory, g!NonSchoolTime, g!Activity_MainName, g!Activity_SecondaryName

                If ActNames.Count > 0 Then

                    rtxt.Append("{\fs24\b \ul Δραστηριότητες στις οποίες συμμετείχε ο/η μαθητής/τρια: \ul0 \b0 \par ").AppendLine()

                    For Each ActName In ActNames

                        If (ActName.Activity_MainName <> "Άλλη δραστηριότητα") And (ActName.Activity_MainName <> oldMainName) Then

                            oldMainName = ActName.Activity_MainName
                            oldSecName = ""
                            rtxt.Append("{\fs22\b   " & ActName.Activity_MainName & "\b0" & "\par").AppendLine()
                        End If

                        If (ActName.Activity_SecondaryName <> "Άλλη δραστηριότητα") And (ActName.Activity_SecondaryName <> oldSecName) Then
                            oldSecName = ActName.Activity_SecondaryName
                            rtxt.Append("{\fs22\b      " & ActName.Activity_SecondaryName & "\b0" & "\par").AppendLine()
                        End If

                        rtxt.Append(If(ActName.Activity_MainName <> "Άλλη δραστηριότητα", "\fs20      ", "\fs20") & "   - " & ActName.ActName & " - " & CDate(Strings.Left(ActName.ActDate, 10)).ToString("ddd. dd/MM/yyyy") & If(ActName.ActSupervisor = "", "", " - " & ActName.ActSupervisor) & If(ActName.ActDesc = "", "", " - " & ActName.ActDesc) & "\par").AppendLine()
                    Next

                End If

            End If

            ' Wraps the fragments in an RTF document header that uses the Greek ANSI code page
            ' 1253 so the Greek text renders.
            rtxtActivities.Rtf = "{\rtf1\ansi\ansicpg1253\deff0\deflang1033" & rtxt.ToString & "}"

        Else
            lblStudentName.Text = ""
            rtxtActivities.Rtf = ""
        End If

        Cursor = Cursors.Default

    End Sub

    Private Sub ChkShowAll_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkShowAll.CheckedChanged
        ' Passes Nothing for both sender and event arguments, so the load handler must not depend
        ' on them.
        Call FrmDDK_Load(Nothing, Nothing)
    End Sub

End Class
