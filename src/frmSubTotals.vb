''' <summary>
''' Builds a per-teacher summary of substitutions when the form loads: one row per teacher, a total
''' column, and one column per successive substitution date. Load reads the cutoff date and the
''' excluded name from Settings, then filters Substitutes_ into the working table dtSubToWho. It
''' counts each date-and-period slot once for the total. It then repeatedly takes each teacher's
''' earliest remaining date, writes it into a new numbered column, and deletes those rows from
''' dtSubToWho until none are left. The totals and every date column are merged into dtTeachers by
''' name, and ShowOnlyMe must be set before the form loads.
''' </summary>
Public Class frmSubTotals

    ''' <summary>
    ''' When True, every table built in Load keeps only rows whose name equals TeacherName; it is
    ''' read only in Load, so it has to be set before the form is first shown.
    ''' </summary>
    Public Property ShowOnlyMe As Boolean
    ''' <summary>
    ''' Default name excluded from all counts; Load replaces it with Settings.Sub_ExoBD when that
    ''' value is not null.
    ''' </summary>
    Private Sub_ExoBD As String = "ΕΞΩ Β.Δ."

    Private Sub frmTotals_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Formatting to yyyy/MM/dd and converting back to Date drops the time of day, so the
        ' default cutoff is the server's current date at midnight.
        Dim dteMaxDateToView As Date = GetDateTimeFromSQLServer.ToString("yyyy/MM/dd")
        Dim sql As String
        sql = "SELECT maxDateToViewSubstitutes FROM Settings"
        ' An empty Settings table or a null value keeps the server date as the cutoff.
        Dim dt As DataTable = RunSqlAccessR(sql)
        If dt.Rows.Count > 0 Then
            If Not IsDBNull(dt.Rows(0)("maxDateToViewSubstitutes")) Then
                dteMaxDateToView = CDate(dt.Rows(0)("maxDateToViewSubstitutes")).ToString("yyyy/MM/dd")
            End If
        End If

        Dim sqlSettings As String
        sqlSettings = "SELECT Sub_ExoBD FROM Settings"
        Dim dtSettings As DataTable = RunSqlAccessR(sqlSettings)
        ' Reads row 0 without a count check, so Settings is expected to hold at least one row at
        ' this point.
        If Not IsDBNull(dtSettings.Rows(0)("Sub_ExoBD")) Then
            Sub_ExoBD = dtSettings.Rows(0)("Sub_ExoBD")
        End If

        ' Runs before Teachers_ and Substitutes_ are queried below.
        CopyTableSubstitutes_()


        'αν το μέγεθος της οθονης ειναι μικρότερο από το μέγεθος τότε μικρύνει το μέγεθος 
        'κατα 25% και βάλε και scroll bar
        Dim sw, sh As Integer
        sw = Screen.PrimaryScreen.Bounds.Width
        sh = Screen.PrimaryScreen.Bounds.Height
        ' Example: on an 800x600 screen the width test fires and the form becomes 600x450 with
        ' scroll bars, while a 1024x768 screen leaves the form unchanged.
        If ((sw < 1000) Or (sh < 600)) Then
            Me.AutoScroll = True
            Me.Size = New Size(sw * 0.75, sh * 0.75)
        End If

        'να φέρει ολους όσους συμμετέχουν
        Dim qry1 = From Teachers In Teachers_ Select Teachers("FullName")

        Dim dtTeachers As New DataTable
        dtTeachers.Columns.Add("Όνομα", Type.GetType("System.String"))

        For Each Teachers In qry1
            If (ShowOnlyMe = True) Then
                If (Teachers = TeacherName) Then
                    Dim row As DataRow = dtTeachers.NewRow
                    row("Όνομα") = Teachers
                    dtTeachers.Rows.Add(row)
                End If
            Else 'show all
                Dim row As DataRow = dtTeachers.NewRow
                row("Όνομα") = Teachers
                dtTeachers.Rows.Add(row)
            End If
        Next
        ' Merge later matches incoming rows on this key, so each total and date column lands on
        ' the teacher's existing row instead of adding a new one; duplicate names in Teachers_
        ' would make this assignment throw.
        dtTeachers.PrimaryKey = {dtTeachers.Columns("Όνομα")}

        'δες πόσες αναπληρώσεις κάνουν μέχρι την ημερομηνία dteMaxDateToView

        Dim qry = From Substitutes In Substitutes_
                  Where Substitutes.Item("FullName") <> Sub_ExoBD And Substitutes.Item("dte") <= dteMaxDateToView Select Substitutes

        ' Working copy of the filtered substitutions; the loop below deletes rows from it, while
        ' Substitutes_ is not modified in this form.
        Dim dtSubToWho As New DataTable
        dtSubToWho.Columns.Add("SubstituteID", Type.GetType("System.Int32"))
        dtSubToWho.Columns.Add("FullName", Type.GetType("System.String"))
        dtSubToWho.Columns.Add("Dte", Type.GetType("System.DateTime"))
        dtSubToWho.Columns.Add("Period", Type.GetType("System.Int32"))
        dtSubToWho.Columns.Add("SubToWho", Type.GetType("System.String"))

        For Each Substitutes In qry
            If (ShowOnlyMe = True) Then
                If (Substitutes.Item("FullName") = TeacherName) Then
                    Dim row As DataRow = dtSubToWho.NewRow
                    row("SubstituteID") = Substitutes.Item("SubstituteID")
                    row("FullName") = Substitutes.Item("FullName")
                    row("Dte") = Substitutes.Item("Dte")
                    row("Period") = Substitutes.Item("Period")
                    row("SubToWho") = Substitutes.Item("SubToWho")
                    dtSubToWho.Rows.Add(row)

                End If
            Else 'show all
                Dim row As DataRow = dtSubToWho.NewRow
                row("SubstituteID") = Substitutes.Item("SubstituteID")
                row("FullName") = Substitutes.Item("FullName")
                row("Dte") = Substitutes.Item("Dte")
                row("Period") = Substitutes.Item("Period")
                row("SubToWho") = Substitutes.Item("SubToWho")
                dtSubToWho.Rows.Add(row)
            End If
        Next

        ' Counts date-and-period slots per teacher. Slots that appear in more than one row are
        ' emitted once per slot because of Distinct, while query2 emits one entry
        ' per single-row slot. Example: slots A and B once each and slot C twice give (T,2) here
        ' and (T,1),(T,1) in query2, so query3 totals 3.
        Dim query = From Teachers In Teachers_
                    Join SC In dtSubToWho
                    On Teachers("FullName") Equals SC("FullName")
                    Group By FullName = Teachers("FullName"), dte = SC("dte"), Period = SC("Period") Into Group
                    From g In Group
                    Where Group.Count > 1
                    Select FullName = g.Teachers("FullName"), dte, Period, Group.Count
                    Distinct

        Dim query2 = From Teachers In Teachers_
                     Join SC In dtSubToWho
                     On Teachers("FullName") Equals SC("FullName")
                     Group By FullName = Teachers("FullName"), dte = SC("dte"), Period = SC("Period") Into Group
                     From g In Group
                     Where Group.Count = 1
                     Select FullName = g.Teachers("FullName"), dte, Period, Group.Count


        'στην ουσία συνενώνει το query με το query2
        Dim query3 = From c In query.Concat(query2).AsEnumerable
                     Group By c.FullName Into Group
                     From g In Group
                     Select g.FullName, Group.Count
                     Distinct

        ' Teachers with no substitutions up to the cutoff have no row here, so after the merge
        ' their total cell stays null.
        Dim dtResults As New DataTable
        dtResults.Columns.Add("Όνομα", Type.GetType("System.String"))
        dtResults.Columns.Add("Σύνολο Αναπληρώσεων", Type.GetType("System.Int32"))

        For Each tots In query3
            If (ShowOnlyMe = True) Then
                If (tots.FullName = TeacherName) Then
                    Dim row As DataRow = dtResults.NewRow
                    row("Όνομα") = tots.FullName
                    row("Σύνολο Αναπληρώσεων") = tots.Count
                    dtResults.Rows.Add(row)
                End If
            Else 'show all
                Dim row As DataRow = dtResults.NewRow
                row("Όνομα") = tots.FullName
                row("Σύνολο Αναπληρώσεων") = tots.Count
                dtResults.Rows.Add(row)
            End If
        Next

        'add these dt to the global dt
        dtTeachers.Merge(dtResults)


        ' query44 stops the loop; ii is the header of the column built in each pass, numbered by
        ' n, so pass 1 writes "Ημ 1ης Αναπλήρωσης", pass 2 "Ημ 2ης Αναπλήρωσης" and so on.
        Dim query44 As Boolean = False
        Dim ii As String = "Ημ 1ης Αναπλήρωσης"
        Dim n As Integer = 1

        ' Each pass consumes one date per teacher: a teacher with periods 2 and 3 on day D1 and
        ' period 1 on day D2 gets "D1 (2)" in column 1 and "D2" in column 2, and the third pass
        ' finds nothing and ends the loop.
        While (query44 = False)
            ii = "Ημ " & n & "ης Αναπλήρωσης"
            n = n + 1

            'θέλει να ψάξεις ανά ημερομηνία το πρώτο not exist
            Dim query4 = From Teachers In Teachers_
                         Join SC In dtSubToWho
                         On Teachers("FullName") Equals SC("FullName")
                         Order By SC("dte"), Teachers("FullName")
                         Group By FullName = Teachers("FullName") Into Group
                         Select Group.First

            'κανω ενα datatable τις 2 στηλες με fullname και mindate
            Dim newdt As New DataTable
            newdt.Columns.Add("FullName", Type.GetType("System.String"))
            newdt.Columns.Add("MinOfdte", Type.GetType("System.DateTime"))

            ' Ordering by dte before grouping keeps each group's rows in date order, so
            ' Group.First is the teacher's earliest remaining row.
            Dim colDeletedFromDteToWho = query4.ToList

            'να ψαξεις τα ευρεθεντα ανα FullName να κοιτας στο dtSubToWho το FullName να εχει το ιδιο Dte με αυτο στο query4
            For Each tots In colDeletedFromDteToWho
                If (ShowOnlyMe = True) Then
                    If (tots.Teachers.Item("FullName") = TeacherName) Then
                        Dim row As DataRow = newdt.NewRow
                        row("FullName") = tots.Teachers.Item("FullName")
                        row("MinOfdte") = tots.SC.Item("dte")
                        newdt.Rows.Add(row)
                    End If
                Else 'show all
                    Dim row As DataRow = newdt.NewRow
                    row("FullName") = tots.Teachers.Item("FullName")
                    row("MinOfdte") = tots.SC.Item("dte")
                    newdt.Rows.Add(row)
                End If
            Next


            'ΤΩΡΑ ΤΟ ΈΧΟΥΜΕ FULLNAME ΚΑΙ MIN DTE
            'ΨΑΧΝΩ LOOP DT ΟΠΟΥ ΤΟ DTE ΤΗΣ ΓΡΑΜΜΗΣ ΕΙΝΑΙ ΙΔΙΟ ΜΕ ΑΥΤΟ ΤΟ FULLNAME TO DTE
            Dim DeleteDueToSameDate As Boolean = False

            ' Removes duplicate rows for the same period on a teacher's earliest date, one
            ' SubstituteID per pass, until every slot has a single row; with IDs 10 and 11 listed
            ' in that order, 10 goes on the first pass and the second pass finds no duplicate.
            ' This matches query, which counts a repeated slot once.
            Do While DeleteDueToSameDate = False

                ' Set True first so the loop ends on the first pass that finds nothing to delete.
                DeleteDueToSameDate = True
                Dim query7 = From SD In newdt
                             Join SC In dtSubToWho
                             On SD("MinOfdte") Equals SC("dte") And SD("FullName") Equals SC("FullName")
                             Group By MinOfdte = SD("MinOfdte"), FullName = SD("FullName"), Period = SC("Period") Into Group
                             From g In Group
                             Where Group.Count > 1
                             Select g.SC("SubstituteID")

                Dim lSubToWho As List(Of Object) = query7.ToList

                'delete it from dtsubtowho
                If lSubToWho.Count > 0 Then
                    DeleteDueToSameDate = False
                    ' Only the first listed ID is removed per pass, and query7 is rebuilt on the
                    ' next pass against the smaller table.
                    Dim lsSelect As String = "SubstituteID = " & lSubToWho.Item(0)
                    Dim f() As DataRow = dtSubToWho.Select(lsSelect)
                    For Each row As DataRow In f
                        dtSubToWho.Rows.Remove(row)
                    Next
                End If 'lSubToWho.Count > 0

            Loop

            'get min date only from newdt
            Dim query10 = From SD In newdt.AsEnumerable
                          Join SC In dtSubToWho.AsEnumerable
                          On SD("MinOfdte") Equals SC("dte") And SD("FullName") Equals SC("FullName")
                          Select FullName = SD("FullName"), MinOfdte = SD("MinOfdte"), SubstituteID = SC("SubstituteID")

            'κανω ενα datatable τις 2 στηλες με fullname και mindate
            Dim newdt2 As New DataTable
            ' Holds every remaining row on each teacher's earliest date, one per period, with the
            ' SubstituteID needed for deletion at the end of the pass.
            newdt2.Columns.Add("FullName", Type.GetType("System.String"))
            newdt2.Columns.Add("MinOfdte", Type.GetType("System.DateTime"))
            newdt2.Columns.Add("SubstituteID", Type.GetType("System.Int32"))
            For Each tots In query10
                If (ShowOnlyMe = True) Then
                    If (tots.FullName = TeacherName) Then
                        Dim row As DataRow = newdt2.NewRow
                        row("FullName") = tots.FullName
                        row("MinOfdte") = tots.MinOfdte
                        row("SubstituteID") = tots.SubstituteID
                        newdt2.Rows.Add(row)
                    End If
                Else 'show all
                    Dim row As DataRow = newdt2.NewRow
                    row("FullName") = tots.FullName
                    row("MinOfdte") = tots.MinOfdte
                    row("SubstituteID") = tots.SubstituteID
                    newdt2.Rows.Add(row)
                End If
            Next

            'get the sql statement of substitutions
            sql = "SELECT tblSubDetails.FullName AS Όνομα, tblSubDetails.MinOfdte AS [" & ii & "] FROM tblSubDetails;"

            dt = RunSqlAccess(sql)


            Dim query8 = From SDs In newdt2.AsEnumerable
                         Select FullName = SDs("FullName"), MinOfdte = SDs("MinOfdte")


            ' Two columns: the name and this pass's date as text, which lets the count suffix be
            ' appended; "dddd" gives the day name in the current culture.
            dt = New DataTable
            dt.Columns.Add("Όνομα", Type.GetType("System.String"))
            dt.Columns.Add(ii, Type.GetType("System.String"))

            ' Counts the rows per teacher for this date, that is, how many periods they cover that
            ' day.
            Dim dictResult5 As New Dictionary(Of String, Integer)
            For Each tots In query8
                If Not dictResult5.ContainsKey(tots.FullName) Then 'columns
                    dictResult5.Add(tots.FullName, 0)
                End If
                If (ShowOnlyMe = True) Then
                    If (tots.FullName = TeacherName) Then
                        Dim row As DataRow = dt.NewRow
                        row("Όνομα") = tots.FullName
                        row(ii) = CDate(tots.MinOfdte).ToString("dddd, dd MMM yyyy")
                        dictResult5(tots.FullName) += 1 'add 1
                        dt.Rows.Add(row)
                    End If
                Else 'show all
                    Dim row As DataRow = dt.NewRow
                    row("Όνομα") = tots.FullName
                    row(ii) = CDate(tots.MinOfdte).ToString("dddd, dd MMM yyyy")
                    dictResult5(tots.FullName) += 1 'add 1
                    dt.Rows.Add(row)
                End If

            Next

            ' Every row of a teacher gets the same text: two periods on one date give "date (2)"
            ' on both rows, and a single period shows the bare date, so collapsing them onto one
            ' keyed row loses nothing.
            For Each row As DataRow In dt.Rows
                If dictResult5.ContainsKey(row.Item("Όνομα")) Then
                    If (dictResult5(row.Item("Όνομα")) > 1) Then
                        row.Item(ii) = row.Item(ii) & " (" & dictResult5(row.Item("Όνομα")) & ")"
                    End If
                End If
            Next

            ' An empty dt means no displayed teacher has rows left, so this is the last pass and
            ' no column is added for it.
            If (dt.Rows.Count > 0) Then
                dtTeachers.Merge(dt)
            Else
                query44 = True 'there is no substitute in the data match
            End If


            ' Deleting this pass's rows makes the next pass's query4 find each teacher's next
            ' date; without it the loop would repeat the same date and never end.
            Dim query12 = (From SDs In newdt2.AsEnumerable
                           Select SDs("SubstituteID")).ToList

            'MUST DELETE according to substituteid
            'delete these
            If (query12.Count) > 0 Then
                ' IDs 3 and 7 give the filter "SubstituteID IN (3,7)".
                Dim lSelect As String = "SubstituteID IN (" & String.Join(",", query12.ToArray()) & ")"
                Dim f() As DataRow = dtSubToWho.Select(lSelect)
                For Each row As DataRow In f
                    dtSubToWho.Rows.Remove(row)
                Next
            End If
        End While

        ' dtTeachers now holds the name, the total and every date column added by the passes.
        Me.DataGridView1.DataSource = dtTeachers
        DataGridView1.AutoResizeColumns()
        SetSelect(Me)

    End Sub
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdExport2Excel_Click(sender As Object, e As EventArgs) Handles cmdExport2Excel.Click
        ' Hands the grid control, not dtTeachers, to the export routine.
        ExportExcel.ExportDGVtoExcel(DataGridView1)
    End Sub
End Class
