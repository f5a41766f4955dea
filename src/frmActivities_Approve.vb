' Lists the activities marked IncludeInDDK in a grid so they can be approved. Each activity is
' joined with its row in the Activities_ddk_Approve table, and the user can tick Εγκρίθηκε or edit
' Σχόλια; both changes are written back to the database. It also prints a form for the selected
' activity. LoadActivities is the central step: it refreshes the approval table, builds a new
' DataTable, rebinds the grid with the previous sort restored, colours the rows and fills the
' details box through the SelectionChanged handler. Every edit goes through
' UpdateActivities_ddk_Approve, which calls UpdateApproval and then reloads the whole grid.
Imports System.ComponentModel

Public Class frmActivities_Approve

    Private Sub frmActivities_Approve_Load(sender As Object, e As EventArgs) Handles Me.Load
        Call LoadActivities(-1)
    End Sub

    ''' <summary>
    ''' Holds the approval rows that LoadTableActivities_ddk_Approve_ reads. LoadActivities joins
    ''' against it, so it is refreshed before every join; otherwise approvals saved since the last
    ''' load would show as missing.
    ''' </summary>
    Dim Activities_ddk_Approve_ As DataTable

    ''' <summary>
    ''' Refreshes the approval table. Rows for deleted activities are removed first and the
    ''' remaining rows are read afterwards, so an approval without an activity never reaches
    ''' Activities_ddk_Approve_.
    ''' </summary>
    Private Sub LoadTableActivities_ddk_Approve_()
        Dim sql As String

        'be sure that the sync table doesn't have any record that was deleted from the  existing tables:
        sql = "DELETE FROM Activities_ddk_Approve WHERE ActivityID NOT IN (SELECT ActivityID FROM Activities)"
        RunSqlAccessR(sql, -10, 0)

        'read the sync table into the datatable:
        sql = "SELECT * FROM Activities_ddk_Approve"
        Activities_ddk_Approve_ = RunSqlAccessR(sql, -10, 0)

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch. SelectedActivity is a row position, not an ActivityID. With
    ''' -1, the cursor stays on the first row. The save path passes the index of the row just
    ''' edited, so the same position is selected again after the reload.
    ''' </summary>
    Private Sub LoadActivities(Optional ByVal SelectedActivity As Integer = -1)
        'Το SelectedActivity είναι το SelectedRow πάνω στο dgvActivities

        Call LoadTableActivities_ddk_Approve_()

        Cursor = Cursors.WaitCursor

        ' Group Join with DefaultIfEmpty is a left outer join, so activities without an approval
        ' row are kept. For those, p is Nothing and the defaults apply: ID -1, Approved False and
        ' empty strings. The -1 ID is what later marks a row as never reviewed, both for its
        ' colour and for choosing INSERT rather than UPDATE.
        Dim Activities As Object = From Activity In mdCopyTablesToPublicVar.Activities_ _
        Group Join Activities_ddk_Approve In Activities_ddk_Approve_ On Activity("ActivityID") Equals Activities_ddk_Approve("ActivityID") Into s = Group _
        From p In s.DefaultIfEmpty _
        Where Activity("IncludeInDDK") _
        Order By Activity("ActDate") _
        Select ActivityID = Activity("ActivityID"), ActName = Activity("ActName"), ActDesc = Activity("ActDesc"), ActPeriod = Activity("ActPeriod"), ActDate = Activity("ActDate"), _
            ActTmSynd = Activity("ActTmSynd"), ActAM = Activity("ActAM"), ActRpt = Activity("ActRpt"), ActRptText = Activity("ActRptText"), ActRptString = Activity("ActRptString"), ActTeacherName = Activity("ActTeacherName"), ActSupervisor = Activity("ActSupervisor") _
            , Activities_ddk_ApproveID = If(p Is Nothing, -1, p("Activities_ddk_ApproveID")), Approved = If(p Is Nothing, False, p("Approved")), ApprovalComments = If(p Is Nothing, "", p("ApprovalComments")) _
            , ApprovedDateDate = If(p Is Nothing, "", p("ApprovedDateDate")), ApprovalTeacher = If(p Is Nothing, "", p("ApprovalTeacher"))

        ' This is the typed table bound to the grid. The Boolean type on Εγκρίθηκε makes the grid
        ' show a check box for it. The column names created here are the keys that every other
        ' method uses to look up cells.
        Dim dt_ As New DataTable
        dt_.Columns.Add("ActivityID", Type.GetType("System.Int32"))
        dt_.Columns.Add("Όνομα", Type.GetType("System.String"))
        dt_.Columns.Add("Περιγραφή", Type.GetType("System.String"))
        dt_.Columns.Add("Περίοδος(οι)", Type.GetType("System.String"))
        dt_.Columns.Add("Ημερομηνία(ες)", Type.GetType("System.String"))
        dt_.Columns.Add("Τμήμα(τα)/Συνδιδασκαλία(ες)", Type.GetType("System.String"))
        dt_.Columns.Add("ΑΜ", Type.GetType("System.String"))
        dt_.Columns.Add("ActRpt", Type.GetType("System.Boolean"))
        dt_.Columns.Add("Επανάληψη", Type.GetType("System.String"))
        dt_.Columns.Add("ActRptString", Type.GetType("System.String"))
        dt_.Columns.Add("Καταχωρήθηκε από", Type.GetType("System.String"))
        dt_.Columns.Add("Υπεύθυνος", Type.GetType("System.String"))
        dt_.Columns.Add("Activities_ddk_ApproveID", Type.GetType("System.Int32"))
        dt_.Columns.Add("Εγκρίθηκε", Type.GetType("System.Boolean"))
        dt_.Columns.Add("Σχόλια", Type.GetType("System.String"))
        dt_.Columns.Add("Ημερομηνία", Type.GetType("System.String"))
        dt_.Columns.Add("Εγκρίνων", Type.GetType("System.String"))

        For Each act As Object In Activities
            Dim dr_ As DataRow = dt_.NewRow
            dr_("ActivityID") = act.ActivityID
            dr_("Όνομα") = act.ActName
            dr_("Περιγραφή") = act.ActDesc
            ' ActPeriod is a ';'-separated list, and only its first and last entries are shown.
            ' For example, "2;3;4" gives "2 - 4", and a single "5" gives "5 - 5".
            dr_("Περίοδος(οι)") = Split(act.ActPeriod, ";")(0) & " - " & Split(act.ActPeriod, ";")(Split(act.ActPeriod, ";").Length - 1)
            ' When the list starts and ends with 99, fixed text replaces the range.
            If dr_("Περίοδος(οι)") = "99 - 99" Then
                dr_("Περίοδος(οι)") = "Εκτός ωραρίου σχολείου"
            End If
            dr_("Ημερομηνία(ες)") = act.ActDate
            dr_("Τμήμα(τα)/Συνδιδασκαλία(ες)") = act.ActTmSynd
            dr_("ΑΜ") = act.ActAM
            dr_("ActRpt") = act.ActRpt
            dr_("Επανάληψη") = If(act.ActRptText = "", "Δεν υπάρχει επανάληψη", act.ActRptText)
            dr_("ActRptString") = act.ActRptString
            dr_("Καταχωρήθηκε από") = act.ActTeacherName
            dr_("Υπεύθυνος") = act.ActSupervisor
            dr_("Activities_ddk_ApproveID") = act.Activities_ddk_ApproveID
            dr_("Εγκρίθηκε") = act.Approved
            dr_("Σχόλια") = act.ApprovalComments
            dr_("Ημερομηνία") = act.ApprovedDateDate
            dr_("Εγκρίνων") = act.ApprovalTeacher
            dt_.Rows.Add(dr_)
        Next

        'keep the column on which the table is sorted before binding with the new datatable
        RemoveHandler dgvActivities.SelectionChanged, AddressOf dgvActivities_SelectionChanged
        ' The sort is saved before rebinding because a new DataSource clears it. The column is
        ' remembered by index, which works because dt_ always adds its columns in the same order.
        Dim Col_Sort As DataGridViewColumn = dgvActivities.SortedColumn
        Dim Order_Sort As SortOrder = SortOrder.None
        Dim Order_ColIndex As Integer = 0
        If Not IsNothing(Col_Sort) Then
            Order_ColIndex = Col_Sort.Index
            Order_Sort = Col_Sort.HeaderCell.SortGlyphDirection
        End If
        dgvActivities.DataSource = dt_
        If Not IsNothing(Col_Sort) Then
            ' Any glyph other than Descending is restored as Ascending.
            dgvActivities.Sort(dgvActivities.Columns(Order_ColIndex), If(Order_Sort = SortOrder.Descending, ListSortDirection.Descending, ListSortDirection.Ascending))
        End If
        AddHandler dgvActivities.SelectionChanged, AddressOf dgvActivities_SelectionChanged

        ' Hidden columns still hold values used elsewhere. ActivityID and Activities_ddk_ApproveID
        ' are needed when saving, and Περίοδος(οι) and Επανάληψη are used in the details text.
        dgvActivities.Columns("ActivityID").Visible = False
        dgvActivities.Columns("ActRpt").Visible = False
        dgvActivities.Columns("ActRptString").Visible = False
        dgvActivities.Columns("Τμήμα(τα)/Συνδιδασκαλία(ες)").Visible = False
        dgvActivities.Columns("ΑΜ").Visible = False
        dgvActivities.Columns("Περίοδος(οι)").Visible = False
        dgvActivities.Columns("Επανάληψη").Visible = False
        dgvActivities.Columns("Activities_ddk_ApproveID").Visible = False

        ' Only Εγκρίθηκε and Σχόλια can be edited, matching the two grid events that save changes.
        For Each column As DataGridViewColumn In dgvActivities.Columns
            If column.Name = "Εγκρίθηκε" Or column.Name = "Σχόλια" Then
                column.ReadOnly = False
            Else
                column.ReadOnly = True
            End If
        Next

        dgvActivities.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill


        ' The explicit call below fills the details text even when setting CurrentCell raises no
        ' SelectionChanged.
        If dgvActivities.RowCount > 0 Then
            dgvActivities.CurrentCell = dgvActivities.Rows(0).Cells("Όνομα")
        End If

        Call dgvActivities_SelectionChanged(dgvActivities, Nothing)

        ' Colours are applied after binding because the new DataSource creates new grid rows that
        ' carry none of the earlier cell styles.
        Call AddColourCodes()

        ' The bounds check skips an index that is too large, for example when the reloaded table
        ' has fewer rows than before.
        If SelectedActivity <> -1 Then
            If dgvActivities.RowCount > SelectedActivity Then
                dgvActivities.CurrentCell = dgvActivities.Rows(SelectedActivity).Cells("Όνομα")
            End If
        End If

        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Colours every cell of a row by its approval state. Green means an approval row exists and
    ''' Εγκρίθηκε is ticked; red means one exists but is not ticked; orange means
    ''' Activities_ddk_ApproveID is -1, i.e. no approval has been saved. The three tests cannot
    ''' overlap, so each row gets one colour. The method is rerun after every rebind and after every
    ''' sort.
    ''' </summary>
    Private Sub AddColourCodes()

        'make cells coloured according to approval state
        For Each r As DataGridViewRow In dgvActivities.Rows
            If r.Cells("Activities_ddk_ApproveID").Value <> -1 And r.Cells("Εγκρίθηκε").Value Then
                For Each c As DataGridViewCell In r.Cells
                    c.Style.BackColor = Color.Green
                Next
            End If

            If r.Cells("Activities_ddk_ApproveID").Value <> -1 And Not r.Cells("Εγκρίθηκε").Value Then
                For Each c As DataGridViewCell In r.Cells
                    c.Style.BackColor = Color.Red
                Next
            End If

            If r.Cells("Activities_ddk_ApproveID").Value = -1 Then
                For Each c As DataGridViewCell In r.Cells
                    c.Style.BackColor = Color.Orange
                Next
            End If

        Next

    End Sub

    ''' <summary>
    ''' Builds the text in txtSelectedActivity for the current row. Basic fields come from the grid
    ''' cells. DDK units and the class and student lists come from the in-memory Activities_ row.
    ''' Students with a test come from a database query. With no current row, the box is cleared.
    ''' </summary>
    Private Sub dgvActivities_SelectionChanged(sender As Object, e As EventArgs) Handles dgvActivities.SelectionChanged

        Cursor = Cursors.WaitCursor

        If Not IsNothing(dgvActivities.CurrentRow) Then

            Dim SelectedAct As String = "Όνομα Δραστηριότητας: " & dgvActivities.CurrentRow.Cells("Όνομα").Value & vbCrLf
            SelectedAct += "Περιγραφή: " & If(dgvActivities.CurrentRow.Cells("Περιγραφή").Value <> "", dgvActivities.CurrentRow.Cells("Περιγραφή").Value, "Δεν υπάρχει περιγραφή") & vbCrLf
            SelectedAct += "Περίοδος(οι): " & dgvActivities.CurrentRow.Cells("Περίοδος(οι)").Value & vbCrLf
            ' Ημερομηνία(ες) holds ';'-separated dates. More than one entry gives fixed text. A
            ' single entry is parsed with CDate and written as weekday, day, full month name and
            ' year.
            SelectedAct += "Ημερομηνία: " & If(Split(dgvActivities.CurrentRow.Cells("Ημερομηνία(ες)").Value, ";").Length > 1, "Η δραστηριότητα επαναλαμβάνεται σε περισσότερες απο μια ημερομηνίες", CDate(dgvActivities.CurrentRow.Cells("Ημερομηνία(ες)").Value).ToString("dddd, dd MMMM yyyy")) & vbCrLf
            SelectedAct += "Επανάληψη: " & If(dgvActivities.CurrentRow.Cells("Επανάληψη").Value <> "", dgvActivities.CurrentRow.Cells("Επανάληψη").Value, "Δεν υπάρχει επανάληψη") & vbCrLf
            SelectedAct += "Καταχωρήθηκε από: " & dgvActivities.CurrentRow.Cells("Καταχωρήθηκε από").Value & vbCrLf
            SelectedAct += "Υπεύθυνος: " & If(dgvActivities.CurrentRow.Cells("Υπεύθυνος").Value <> "", dgvActivities.CurrentRow.Cells("Υπεύθυνος").Value, "Δεν έχει καταχωρηθεί υπεύθυνος") & vbCrLf
            ' Finds the activity again by ActivityID in the in-memory table, which has DDKGrade
            ' and the raw ActAM and ActTmSynd lists that are not copied into the grid. qry1(0)
            ' expects the ID to be present there.
            Dim qry1 = From Activity In mdCopyTablesToPublicVar.Activities_ Where Activity("ActivityID") = dgvActivities.CurrentRow.Cells("ActivityID").Value Select Activity
            Dim ActName As String = qry1(0)("ActName")
            Dim ActDesc As String = qry1(0)("ActDesc")
            Dim ActPeriod() As String = Split(qry1(0)("ActPeriod"), ";")
            Dim PeriodStart As Integer = ActPeriod(0)
            Dim PeriodFinish As Integer = ActPeriod(ActPeriod.Length - 1)
            Dim ActDate() As String = Split(qry1(0)("ActDate"), ";")
            Dim ActRpt As Boolean = qry1(0)("ActRpt")
            Dim ActRptText As String = qry1(0)("ActRptText")
            Dim ActSupervisor As String = qry1(0)("ActSupervisor")
            ' ActAM and ActTmSynd are split on ',' rather than ';'. Split of an empty string
            ' returns one empty element, which is why the class check below tests the first
            ' element rather than the count.
            Dim ListOfActAM() As String = Split(qry1(0)("ActAM"), ",")
            Dim ListOfActTmSynd() As String = Split(qry1(0)("ActTmSynd"), ",")
            Dim ActDDKGrade As Integer = qry1(0)("DDKGrade")
            SelectedAct += "Μονάδες ΔΔΚ: " & ActDDKGrade & vbCrLf
            If ListOfActTmSynd.Count > 0 Then
                If ListOfActTmSynd(0) <> "" Then
                    ' Counts the distinct classes of students who have at least one StudentChoices
                    ' row. If the activity lists that many classes, it is reported as involving
                    ' the whole school. Only the counts are compared.
                    Dim qryStudentsInvolved = From Students In mdCopyTablesToPublicVar.Students_ Join StudentChoices In mdCopyTablesToPublicVar.StudentChoices_ On Students("StudentID") Equals StudentChoices("StudentID") _
                                              Select [Class] = Students("Class") Distinct
                    If ListOfActTmSynd.Count = qryStudentsInvolved.Count Then
                        SelectedAct += "Στη δραστηριότητα συμμετέχει ολόκληρο το σχολείο." & vbCrLf
                    Else
                        SelectedAct += "Στη δραστηριότητα συμμετέχουν τα τμήματα: "
                        For Each ClassInvolved As String In ListOfActTmSynd
                            SelectedAct += ClassInvolved & ", "
                        Next
                        ' Removes the trailing ", " left by the loop, so "A1, B2, " becomes "A1,
                        ' B2".
                        SelectedAct = Strings.Left(SelectedAct, SelectedAct.Length - 2)
                        SelectedAct += vbCrLf
                    End If
                End If
            End If

            ' Selects the AMs of students already covered by their class. The next query excludes
            ' them, so a listed student is shown individually only when their class is not listed.
            Dim qrySQLText = From Students In mdCopyTablesToPublicVar.Students_ Where ListOfActTmSynd.Contains(Students("Class")) Order By Students("Class"), Students("AM") Select Students("AM")
            Dim qryAM = From Students In mdCopyTablesToPublicVar.Students_ Where ListOfActAM.Contains(Students("AM")) And Not qrySQLText.Contains(Students("AM")) Order By Students("Class"), Students("LastName"), Students("FirstName"), Students("AM") Select AM = Students("AM"), FirstName = Students("FirstName"), LastName = Students("LastName"), [Class] = Students("Class")
            ' qryAM is a deferred query, so each Count call and the loop run it again.
            If qryAM.Count > 0 Then
                SelectedAct += "Στη δραστηριότητα συμμετέχουν οι μαθητές:" & vbCrLf
            End If
            If qryAM.Count > 0 Then
                Dim counter As Integer = 0
                For Each Student In qryAM
                    counter += 1
                    SelectedAct += counter.ToString & " "
                    SelectedAct += Student.Class & " "
                    SelectedAct += Student.AM.ToString & " "
                    SelectedAct += Student.LastName & " "
                    SelectedAct += Student.FirstName & " "
                    SelectedAct += vbCrLf
                Next
            End If

            Dim SQL As String
            ' Lists the students whose Activities_ActAM row for this activity has tstWarned = 1,
            ' sorted like the list above. The ActivityID is placed into the SQL text directly from
            ' the grid cell.
            SQL = "SELECT Class, AM, LastName, FirstName FROM Students where AM IN (" _
                & "SELECT ActAM FROM Activities_ActAM where ActivityID=" & dgvActivities.CurrentRow.Cells("ActivityID").Value & " AND tstWarned=1" _
                & ") ORDER BY Class, LastName, FirstName, AM"
            Dim Table As DataTable
            Table = RunSqlAccessR(SQL, -10, 0)
            If Table.Rows.Count > 0 Then
                SelectedAct += vbCrLf
                SelectedAct += "Οι παρακάτω μαθητές έχουν διαγώνισμα κατά τη διάρκεια της δραστηριότητας. "
                SelectedAct += vbCrLf
            End If

            ' Numbering for this second list starts again at 1.
            Dim counter_ As Integer = 0
            For Each row As DataRow In Table.Rows
                counter_ += 1
                SelectedAct += counter_.ToString & " "
                SelectedAct += row("Class") & " "
                SelectedAct += row("AM").ToString & " "
                SelectedAct += row("LastName") & " "
                SelectedAct += row("FirstName") & " "
                SelectedAct += vbCrLf
            Next

            Me.txtSelectedActivity.Text = SelectedAct

        Else
            Me.txtSelectedActivity.Text = ""
        End If

        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' A click on a Εγκρίθηκε check box saves the change; a click on that column's header sorts the
    ''' column instead.
    ''' </summary>
    Private Sub dgvActivities_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvActivities.CellContentClick
        If dgvActivities.Columns(e.ColumnIndex).Name = "Εγκρίθηκε" And e.RowIndex <> -1 Then
            Dim Approved As Boolean = Not dgvActivities.Rows(e.RowIndex).Cells(e.ColumnIndex).Value 'edw einai antistrofo: alla pairno to antitheto, giati otan ginei click, oti eixe o xristis tha allaksei to antithetou ths epilogis tou

            'update sync table based on the current state of the datagrid:
            Call UpdateActivities_ddk_Approve(e.RowIndex, Approved)

        ElseIf dgvActivities.Columns(e.ColumnIndex).Name = "Εγκρίθηκε" And e.RowIndex = -1 Then 'clicked the header

            '-----------------------------
            'after clicking on the header cell automatically the datagrid sorts in ascending order
            'so clicking twice it sorts in descending order
            'one way to avoid it is to add the column programatically in the datastrure as boolean: Type.GetType("System.Boolean")
            '------------------------------
            Dim eSortedColumn As DataGridViewColumn = dgvActivities.SortedColumn
            ' The cast keeps the numeric value, so the cases test the grid's SortOrder numbers.
            ' Ascending (1, the same value as ListSortDirection.Descending) gives Descending.
            ' Descending (2) gives Ascending. None (0) gives Ascending. Each header click
            ' therefore toggles the order.
            Dim eSortOrder As ListSortDirection = CType(dgvActivities.SortOrder, ListSortDirection)
            Select Case eSortOrder
                Case (ListSortDirection.Descending)
                    eSortOrder = ListSortDirection.Descending
                Case (SortOrder.Descending)
                    eSortOrder = ListSortDirection.Ascending
                Case (SortOrder.None)
                    eSortOrder = ListSortDirection.Ascending 'when forcing sorting, this is the default
            End Select

            dgvActivities.Sort(dgvActivities.Columns(e.ColumnIndex), eSortOrder)

        End If

    End Sub

    Private Sub dgvActivities_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvActivities.CellValueChanged
        If dgvActivities.Columns(e.ColumnIndex).Name = "Σχόλια" Then
            ' CBool reads the tick as it currently is. The click handler inverts it instead
            ' because its value has not yet changed when the click arrives.
            Dim Approved As Boolean = CBool(dgvActivities.Rows(e.RowIndex).Cells("Εγκρίθηκε").Value)

            'update sync table based on the current state of the datagrid; the grid is reloaded
            'only after the edit has been committed:
            Call UpdateActivities_ddk_Approve(e.RowIndex, Approved, True)
        End If

    End Sub

    ''' <summary>
    ''' Saves the row's approval and comments under the current teacher's name. It then reloads the
    ''' grid and returns to the same row index, after the current event when ReloadLater is set.
    ''' </summary>
    Private Sub UpdateActivities_ddk_Approve(ByVal RowIndex As Integer, ByVal Approved As Boolean, Optional ByVal ReloadLater As Boolean = False)

        ' All values are read from the grid row before saving. An Activities_ddk_ApproveID of -1
        ' makes UpdateApproval insert a row rather than update one.
        Dim ApprovalComments As String = dgvActivities.Rows(RowIndex).Cells("Σχόλια").Value.ToString
        Dim ApprovalTeacher As String = TeacherName
        Dim ActivityID As Integer = CInt(dgvActivities.Rows(RowIndex).Cells("ActivityID").Value.ToString)
        Dim Activities_ddk_ApproveID As Integer = CInt(dgvActivities.Rows(RowIndex).Cells("Activities_ddk_ApproveID").Value)

        Call UpdateApproval(Approved, ApprovalComments, ApprovalTeacher, ActivityID, Activities_ddk_ApproveID)
        If ReloadLater Then
            ' BeginInvoke queues the reload on the form's message loop, so it runs after the
            ' current grid event has returned. RowIndex is captured by the lambda.
            Me.BeginInvoke(New Action(Sub() LoadActivities(RowIndex)))
        Else
            Call LoadActivities(RowIndex)
        End If

    End Sub

    ''' <summary>
    ''' Writes one approval. Any ID other than -1 updates that row; -1 inserts a new row for
    ''' ActivityID. Both paths stamp ApprovedDateDate with the time from GetDateTimeFromSQLServer,
    ''' formatted "yyyy-MM-dd HH:mm:ss". Approved is joined into the SQL as VB's Boolean text, True
    ''' or False.
    ''' </summary>
    Sub UpdateApproval(ByVal Approved As Boolean, ByVal ApprovalComments As String, ByVal ApprovalTeacher As String, ByVal ActivityID As String, ByVal Activities_ddk_ApproveID As String)
        Dim StrSql As String

        'double the quotes so that the text can be stored safely inside the SQL literals
        ApprovalComments = Replace(ApprovalComments, "'", "''")
        ApprovalTeacher = Replace(ApprovalTeacher, "'", "''")

        ' The ID arrives as a String, so "-1" is converted and compared numerically with -1.
        If Activities_ddk_ApproveID <> -1 Then
            StrSql = "UPDATE Activities_ddk_Approve SET Approved = '" & Approved & "', ApprovalComments = '" & ApprovalComments _
                & "', ApprovedDateDate = convert(varchar, '" & GetDateTimeFromSQLServer.ToString("yyyy-MM-dd HH:mm:ss") & "', 20), ApprovalTeacher = '" & ApprovalTeacher & "' WHERE Activities_ddk_ApproveID=" & Activities_ddk_ApproveID
        Else
            StrSql = "INSERT INTO Activities_ddk_Approve (ActivityID, Approved, ApprovalComments, ApprovedDateDate, ApprovalTeacher) VALUES ('" & ActivityID & "','" & Approved & "','" & ApprovalComments & "',convert(varchar, '" & GetDateTimeFromSQLServer.ToString("yyyy-MM-dd HH:mm:ss") & "', 20), '" & ApprovalTeacher & "')"
        End If

        RunSqlAccessR(StrSql, -10, 0)


    End Sub

    ''' <summary>
    ''' Prints the form for the current row only, using a FrmActivities instance to draw the pages.
    ''' With no current row, the list stays Nothing and a message is shown instead.
    ''' </summary>
    Private Sub cmdPrintEntypoDrasis_Click(sender As Object, e As EventArgs) Handles cmdPrintEntypoDrasis.Click

        Cursor = Cursors.WaitCursor

        Call CopyTableActivities_Categories_()

        Dim myForm As FrmActivities = New FrmActivities(True)
        myForm.ListOfActivitiesToPrint = Nothing 'reset previous selection

        If Not IsNothing(dgvActivities.CurrentRow) Then
            ' ReDim (0) creates a one-element array that holds the selected ActivityID.
            ReDim myForm.ListOfActivitiesToPrint(0)
            myForm.ListOfActivitiesToPrint(0) = CInt(dgvActivities.CurrentRow.Cells("ActivityID").Value.ToString)
        End If

        If Not IsNothing(myForm.ListOfActivitiesToPrint) Then
            ' Both print indexes are set to 0 before printing starts.
            myForm.ActivityToprintIndx = 0
            myForm.StudentToPrintIndx = 0
            Call PrintEntypoDrasis(myForm)
        Else
            MsgBox("Δεν έχετε επιλέξει δραστηριότητα που να αξιολογείται στα πλαίσια το Δ.Δ.Κ", MsgBoxStyle.Information, "Επιλέξτε δραστηριότητα")
        End If


        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sets up an A4 PrintDocument whose pages are drawn by myForm.PrintDocument3_PrintPage. That
    ''' method relies on the PageNo, LastRec and index fields of myForm, which are reset here and
    ''' again at each BeginPrint.
    ''' </summary>
    Public Sub PrintEntypoDrasis(ByVal myForm As FrmActivities)
        'set page and rec numbers to the start value in order to refresh the print preview
        myForm.PageNo = 1 'page number set to 1
        myForm.LastRec = 0

        Dim pd As New System.Drawing.Printing.PrintDocument
        AddHandler pd.PrintPage, AddressOf myForm.PrintDocument3_PrintPage
        ' Printing from the preview starts the job again, so the counters are reset at its start.
        AddHandler pd.BeginPrint, Sub(s As Object, ev As System.Drawing.Printing.PrintEventArgs)
                                      myForm.PageNo = 1
                                      myForm.LastRec = 0
                                      myForm.ActivityToprintIndx = 0
                                      myForm.StudentToPrintIndx = 0
                                  End Sub
        Dim dlgPrint As New PrintDialog()
        Dim DresultPrint As Windows.Forms.DialogResult

        'force the paper size A4
        For i As Integer = 0 To pd.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If pd.DefaultPageSettings.PrinterSettings.PaperSizes.Item(i).Kind = System.Drawing.Printing.PaperKind.A4 Then
                pd.DefaultPageSettings.PaperSize = pd.DefaultPageSettings.PrinterSettings.PaperSizes.Item(i)
                Exit For
            End If
        Next

        ' Margins are in hundredths of an inch, so 54 is 0.54 inch (about 13.7 mm) and 50 is half
        ' an inch.
        pd.DefaultPageSettings.Margins.Left = 54
        pd.DefaultPageSettings.Margins.Right = 54
        pd.DefaultPageSettings.Margins.Top = 50
        pd.DefaultPageSettings.Margins.Bottom = 50

        dlgPrint.Document = pd
        DresultPrint = dlgPrint.ShowDialog()

        ' Any result other than OK, including Cancel, opens a preview of the same document.
        ' Printing from that preview starts a new run, which BeginPrint resets.
        If DresultPrint = Windows.Forms.DialogResult.OK Then
            pd.Print()
        Else
            Dim myPreview As New PrintPreviewDialog()
            myPreview.Document = pd
            myPreview.ShowDialog() 'preview
            myPreview.Dispose()
        End If
        ' The dialog and the document are disposed only after printing or the preview has
        ' returned.
        dlgPrint.Dispose()
        pd.Dispose()

    End Sub

    ''' <summary>
    ''' Sorting reorders the grid rows, so the colours are applied again afterwards.
    ''' </summary>
    Private Sub dgvActivities_Sorted(sender As Object, e As EventArgs) Handles dgvActivities.Sorted

        'make cells coloured according to approval state
        Call AddColourCodes()

    End Sub
End Class
