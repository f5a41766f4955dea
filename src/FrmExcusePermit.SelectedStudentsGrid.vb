' Keeps the dgvStudents_In_Out grid in step with the student nodes checked in the
' tvStudents_In_Out tree. Checked nodes are reduced to distinct AM codes, each AM is mapped to a
' StudentID through mdCopyTablesToPublicVar.Students_, and those IDs are compared with the IDs
' already in the grid's ch_ID column. Rows whose ID is no longer selected are deleted, and
' selected IDs without a row get a new row filled from Students_. Afterwards the columns are
' resized and the test marks and contact details are refreshed from the updated grid.
Partial Public Class FrmExcusePermit
    Inherits System.Windows.Forms.Form

#Region "Διαθέσιμοι Μαθητές (για Αποχώρηση)"
    ' Διαθέσιμοι Μαθητές (για Αποχώρηση)
    ' Απόκρυψη Ήδη Επιλεγμένων - Δημιουργία Αποχωρούντων στο dgvStudents_In_out
    Private Sub DgvStudentsAddRemove()
        Dim arrStud_Sel() As String, arrID_Sel(), arrID_In_Out() As Integer
        Dim dw As DataGridViewRow

        ' The tree is walked exactly four levels deep (level, class, team, student), so only
        ' fourth-level nodes are treated as students and only checked ones count.
        For Each nodLevel As TreeNode In tvStudents_In_Out.Nodes
            For Each nodClass As TreeNode In nodLevel.Nodes
                For Each nodTeam As TreeNode In nodClass.Nodes
                    For Each nodStudent As TreeNode In nodTeam.Nodes
                        If nodStudent.Checked = True Then
                            If IsNothing(arrStud_Sel) = True Then
                                ReDim arrStud_Sel(0)
                                ' The AM is the node text before its first space, so "1234 Smith
                                ' John" yields "1234".
                                arrStud_Sel(0) = Strings.Left(nodStudent.Text, InStr(nodStudent.Text, " ") - 1)
                            Else
                                ' The same student can be checked under more than one team node;
                                ' the Contains test keeps each AM only once.
                                If arrStud_Sel.Contains(Strings.Left(nodStudent.Text, InStr(nodStudent.Text, " ") - 1)) = False Then
                                    ReDim Preserve arrStud_Sel(UBound(arrStud_Sel) + 1)
                                    arrStud_Sel(UBound(arrStud_Sel)) = Strings.Left(nodStudent.Text, InStr(nodStudent.Text, " ") - 1)
                                End If
                            End If
                        End If
                    Next
                Next
            Next
        Next

        ' arrStud_Sel(): Επιλέχθηκαν από το tvStudents ή "ψήφισαν" υπέρ τους
        If IsNothing(arrStud_Sel) = False Then
            For Each selectedAM As String In arrStud_Sel
                ' FirstOrDefault returns Nothing when no row has this AM, which converts to an
                ' Integer ID of 0.
                Dim selectedID As Integer = (From st In mdCopyTablesToPublicVar.Students_ Where st("AM").ToString = selectedAM
                                                         Select st("StudentID")).FirstOrDefault

                If IsNothing(arrID_Sel) = True Then
                    ReDim arrID_Sel(0)
                    arrID_Sel(0) = selectedID
                Else
                    ReDim Preserve arrID_Sel(UBound(arrID_Sel) + 1)
                    arrID_Sel(UBound(arrID_Sel)) = selectedID
                End If
            Next
        End If

        ' arrID_In_Out(): Αποχωρούντες
        arrID_In_Out = Nothing
        ' This snapshot of grid IDs is taken before any deletion, so the removal and add loops
        ' below both work from the grid as it was on entry.
        For Each dw In dgvStudents_In_Out.Rows
            If IsNothing(arrID_In_Out) = True Then
                ReDim arrID_In_Out(0)
                arrID_In_Out(0) = dw.Cells(ch_ID).Value
            Else
                ReDim Preserve arrID_In_Out(UBound(arrID_In_Out) + 1)
                arrID_In_Out(UBound(arrID_In_Out)) = dw.Cells(ch_ID).Value
            End If
        Next

        ' Αποχωρούντες
        If IsNothing(arrID_In_Out) = False Then
            ' SelectionChanged is detached on both source grids while rows are deleted and
            ' reattached at the end of this block, so DgvStudents_SelectionChanged does not run
            ' partway through the update.
            RemoveHandler dgvStudents.SelectionChanged, AddressOf DgvStudents_SelectionChanged
            RemoveHandler dgvStudents_In.SelectionChanged, AddressOf DgvStudents_SelectionChanged
            For Each ID As Integer In arrID_In_Out
                ' Για τους μαθητές στο arrID_Sel δεν ισχύει τίποτε
                If IsNothing(arrID_Sel) = False AndAlso arrID_Sel.Contains(ID) = True Then Continue For

                For i As Integer = 0 To dgvStudents_In_Out.RowCount - 1
                    If dgvStudents_In_Out.Rows(i).Cells(ch_ID).Value = ID Then
                        ' Removing a row shifts the later indexes down, so the search stops at the
                        ' first match instead of continuing with stale indexes.
                        dgvStudents_In_Out.Rows.RemoveAt(i)
                        Exit For
                    End If
                Next
            Next
            AddHandler dgvStudents.SelectionChanged, AddressOf DgvStudents_SelectionChanged
            AddHandler dgvStudents_In.SelectionChanged, AddressOf DgvStudents_SelectionChanged
        End If

        ' arrID_Sel():  Επιλέχθηκαν από το tvStudents ή "ψήφισαν" υπέρ τους
        If IsNothing(arrID_Sel) = False Then
            For Each ID As Integer In arrID_Sel
                ' Δεν υπάρχει στην Αποχωρούντες
                If IsNothing(arrID_In_Out) = False AndAlso arrID_In_Out.Contains(ID) = True Then Continue For

                dgvStudents_In_Out.Rows.Add()

                ' The row just appended is taken to be the last one, and its cells are filled from
                ' the first Students_ match for the ID.
                Dim RowsCount As Integer = dgvStudents_In_Out.RowCount - 1
                dgvStudents_In_Out.Rows(RowsCount).Cells(ch_ID).Value = ID

                Dim st_Select = (From st In mdCopyTablesToPublicVar.Students_ Where st.Field(Of Integer)("StudentID") = ID
                                    Select AM = st("AM"), LastName = st("LastName"), FirstName = st("FirstName"), [Class] = st("Class")).ToList
                dgvStudents_In_Out.Rows(RowsCount).Cells(ch_AM).Value = st_Select.Item(0).AM
                dgvStudents_In_Out.Rows(RowsCount).Cells(ch_LastName).Value = st_Select.Item(0).LastName
                dgvStudents_In_Out.Rows(RowsCount).Cells(ch_FirstName).Value = st_Select.Item(0).FirstName
                dgvStudents_In_Out.Rows(RowsCount).Cells(ch_stClass).Value = st_Select.Item(0).[Class]
            Next
        End If

        ' Columns are autosized only when at least one row exists.
        If dgvStudents_In_Out.RowCount > 0 Then dgvStudents_In_Out.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        MarkStudentsWhoHaveTest()
        GetContactDetails()

    End Sub

#End Region


End Class
