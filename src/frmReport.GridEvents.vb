' Event handlers for the report form that keep its four grids (totals, classes, students, week) in
' step, colour cells brown where Absence_Delay marks a suspension (Suspended_home=1), and open a
' student's absence details on double click. A timer starts a background worker that runs
' CopyTableAbsence_, and its completion refreshes the totals through showTotals, as do the period
' combos and two radio buttons. Selecting a totals row drives the other grids by selecting the
' matching class and student rows and then calling their selection handlers directly. Whether
' dtpTo is visible is the shared flag that separates week mode from day mode for dgvWeek, and
' showhidecontrols and the totals selection handler set it.
Partial Public Class frmReport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only the caption depends on the checked radio button; every branch shows the same value, the
    ''' row count of dgvTotals.
    ''' </summary>
    Private Sub SetDgvTotalMessages()
        If rbDelay.Checked Then
            lblTotalsmsg.Text = "Σύνολο μαθητών που εχουν καθυστερήσει:"
            lblTotalsCount.Text = dgvTotals.Rows.Count
        ElseIf rbCountPerStudent.Checked Then
            lblTotalsmsg.Text = "Σύνολο απόντων:"
            lblTotalsCount.Text = dgvTotals.Rows.Count
        Else
            lblTotalsmsg.Text = "Σύνολο απουσιών:"
            lblTotalsCount.Text = dgvTotals.Rows.Count
        End If
    End Sub


    ''' <summary>
    ''' Uses the grid's current row, not e, so the ID comes from the row that holds the current
    ''' cell.
    ''' </summary>
    Private Sub dgvTotals_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvTotals.CellDoubleClick
        If Not IsNothing(dgvTotals.CurrentRow) Then
            Me.Cursor = Cursors.WaitCursor
            Dim studentId As Integer
            Dim sql As String = Nothing

            ' The AM value must also appear in Students_, because the details form is given row 0
            ' of dtinfo and an empty table has no row 0.
            studentId = CInt(dgvTotals.CurrentRow.Cells("AM").Value)


            '...Create a datatable to hold the selected studentIds of students...
            Dim StudentIdFiltered As EnumerableRowCollection(Of [Object]) = From Students In Students_ Where Students("StudentID") = studentId Select Students("StudentID")

            Dim dtinfo As New DataTable
            dtinfo.Columns.Add("StudentID", Type.GetType("System.Int32"))


            '...Populate new table with studentIds...
            For Each value As [Object] In StudentIdFiltered
                Dim dr As DataRow = dtinfo.NewRow()
                dr("StudentID") = value
                dtinfo.Rows.Add(dr)
            Next

            '...Instatiate frmStudentAbsenceDetails and kick off a details search...
            Dim frmStudAbsence As New frmStudentAbsenceDetails
            ' The dialog's controls are set before ShowDialog, so they already hold these values
            ' when it opens.
            frmStudAbsence.chkCurrentTeacherOnly.Checked = False
            frmStudAbsence.chkShowTotalAbsents.Checked = True
            frmStudAbsence.lblID.Text = CStr(dtinfo.Rows.Item(0).Item("StudentID"))
            '...Show form...
            frmStudAbsence.ShowDialog()
            ' The wait cursor stays on this form until the modal dialog closes.
            Me.Cursor = Cursors.Default
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
            frmStudAbsence.Dispose()
            frmStudAbsence = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Both period combos share this handler, so any change to either one recomputes the totals,
    ''' including the changes made in code in rbCountPerStudent_CheckedChanged.
    ''' </summary>
    Private Sub cmbFromToPeriod_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFromPeriod.SelectedIndexChanged, cmbToPeriod.SelectedIndexChanged
        showTotals()
    End Sub

    Private Sub CheckForNumbers(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Codes 8 and 13 are Backspace and Enter. For example, typing 3 passes through, while 8 or
        ' a letter is blanked and reported.
        If Not (Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 13) Then  ' Allow ONLY Backspace, Enter and the numbers 1-7
            Dim allowedString As String = "1234567"
            If Not allowedString.Contains(e.KeyChar.ToString()) Then
                ' Setting KeyChar to the null character and Handled to True keeps the key out of
                ' the control.
                e.KeyChar = ChrW(0)
                e.Handled = True
                MsgBox("Έχετε πληκτρολογήσει ένα μή επιτρεπτό χαρακτήρα. Επιτρέπονται μόνο οι αριθμοί 1-7.", MsgBoxStyle.Information, "Μή επιτρεπτός χαρακτήρας")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Late-bound on sender, so it works for any control with Text and Items. The typed text must
    ''' equal an item's string form exactly, and the loop keeps going after a match without changing
    ''' the result.
    ''' </summary>
    Private Sub cmb_Validated(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim selected As String = sender.Text
        Dim inList As Boolean = False

        For x As Object = 0 To sender.Items.Count - 1
            Dim item As String = sender.Items(x)
            If selected = item Then
                inList = True
            End If

        Next

        If Not inList Then
            ' A Critical box has only an OK button, so it returns Ok and focus always goes back to
            ' the control.
            If MsgBox("Η τιμή που έχετε πληκτρολογήσει δεν συμπεριλαμβάνεται στη λίστα με τις αποδεκτές τιμές." & vbNewLine & "Παρακαλώ επιλέξτε μια τιμή απο τη λίστα.", MsgBoxStyle.Critical, "Μη Επιτρεπτή τιμή") = MsgBoxResult.Ok Then
                sender.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Per-student counting forces the period range 1 to 8 and locks GroupBox1 while it is
    ''' selected. Unchecking only unlocks the group and does not recompute.
    ''' </summary>
    Private Sub rbCountPerStudent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCountPerStudent.CheckedChanged
        If rbCountPerStudent.Checked Then
            cmbFromPeriod.Text = CStr(1)
            cmbToPeriod.Text = CStr(8)
            GroupBox1.Enabled = False
            showTotals()
        Else
            GroupBox1.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' A new class source switches the form back to its initial look: the week controls are hidden
    ''' and the instructions are shown.
    ''' </summary>
    Private Sub dgvClasses_DataSourceChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvClasses.DataSourceChanged
        showhidecontrols(False)
        dgvClasses.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
    End Sub
    Private Sub showhidecontrols(ByVal Show As Boolean)
        dtpTo.Enabled = Show
        dtpTo.Visible = Show
        Label4.Visible = Show
        cmdNext.Visible = Show
        cmdCurrentWeek.Visible = Show
        cmdPrev.Visible = Show
        gbWeek.Visible = Show
        ' The class label is read only when showing, and it needs dgvClasses to have a current
        ' cell.
        If Show Then lblClass.Text = CStr(dgvClasses.CurrentCell.Value)
        lblStudent.Visible = Show
        Label1.Visible = Show
        lblTotal.Visible = Show
        Label2.Visible = Show
        lblDelay.Visible = Show
        Label3.Visible = Show

        lblInstructions.Visible = Not Show
    End Sub


    ''' <summary>
    ''' Also runs on LocationChanged, so the column sizing is applied again whenever the grid moves.
    ''' </summary>
    Private Sub dgvStudents_DataSourceChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvStudents.DataSourceChanged, dgvStudents.LocationChanged
        dgvStudents.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells


        ' The last column fills the remaining width only when there are at least two columns; with
        ' one column the test is 0 > 0 and nothing is done.
        If (dgvStudents.Columns.Count - 1) > 0 Then dgvStudents.Columns(dgvStudents.Columns.Count - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
    End Sub

    Private Sub dgvWeek_CellToolTipTextNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellToolTipTextNeededEventArgs) Handles dgvWeek.CellToolTipTextNeeded
        ' Tooltips appear only in week mode and only for the teacher view.
        If dtpTo.Visible Then
            If rbWeekTeacher.Checked Then e.ToolTipText = CStr(SetDgvWeekToolTip())
        End If
    End Sub

    ''' <summary>
    ''' Also handles CellValueChanged, so every cell edit reruns the layout and the colouring.
    ''' </summary>
    Private Sub dgvWeek_DataSourceChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvWeek.DataSourceChanged, dgvWeek.CellValueChanged
        If Not dtpTo.Visible Then
            dgvWeek.Columns("StudentID").Visible = False
            dgvWeek.Columns("AM").Width = 50
            dgvWeek.Columns("Επώνυμο").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            dgvWeek.Columns("Όνομα").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells

            FrmLogin.DecideOrario(dtpFrom.Value)
            ' One column per period, half the length of orario after DecideOrario for the dtpFrom
            ' date. A length of 14 gives columns "1η Περ." to "7η Περ.", and 15 also gives 7
            ' because Int truncates.
            Dim num As Integer = CInt(Int(FrmLogin.orario.Length / 2))

            For x As Integer = 1 To num
                dgvWeek.Columns(CStr(x) & "η Περ.").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            Next

        End If


        AddColoursToDgvWeek()


    End Sub
    ''' <summary>
    ''' In day mode, rows are students and columns are periods of dtpFrom. In week mode, rows are
    ''' periods and columns are days of a single student. Both modes look up suspended periods and
    ''' colour the matching cell.
    ''' </summary>
    Private Sub AddColoursToDgvWeek()
        With dgvWeek
            Dim StudentID_ As String
            Dim StudentID As Int32
            Dim sqlSt As String

            ' Needs a current row in dgvStudents even in day mode, where each grid row's own
            ' StudentID replaces this value.
            StudentID_ = CStr(dgvStudents.CurrentRow.Cells("AM").Value)

            '...Create a datatable to hold the selected studentIds of students
            Dim StudentIdFiltered As EnumerableRowCollection(Of [Object]) = From st In Students_ Where st("StudentID") = StudentID_ Select st("StudentID")

            '...Insert StudentID into variable...
            StudentID = CInt(StudentIdFiltered.FirstOrDefault())

            If Not dtpTo.Visible Then


                '------- DAY PERIOD! ----------

                For Each row As DataGridViewRow In dgvWeek.Rows
                    StudentID = CInt(row.Cells("StudentID").Value)
                    Dim date_ As Date
                    date_ = dtpFrom.Value


                    ' The date is written as yyyy/MM/dd inside the SQL text, and the ID is
                    ' concatenated as a number.
                    sqlSt = "SELECT * FROM Absence_Delay where AbDate='" & date_.ToString("yyyy/MM/dd") & "' and Suspended_home=1 and StudentID=" & StudentID

                    Dim dt As DataTable
                    dt = CType(RunSqlAccessR(sqlSt, -10, 0), DataTable)


                    If dt.Rows.Count > 0 Then
                        ' Each suspended period picks its column by name: period 3 gives "3η Περ."
                        ' on the student's own row.
                        For Each row1 As DataRow In dt.Rows
                            '...Set the cell style to "Brown"...
                            .Item(row1("Period") & "η Περ.", row.Index).Style.BackColor = Color.Brown
                        Next
                    End If
                Next
                ' Day mode ends here, skipping the week-mode loop below.
                GoTo theEnd

            End If


            '...Colour the suspended periods of each day column...
            For Each column As DataGridViewColumn In dgvWeek.Columns
                Dim colName As String = column.Name
                Try
                    ' Only columns whose name has a date as its third space-separated word get
                    ' colouring. Names such as "AM" throw on the index or on CDate, and the empty
                    ' Catch skips them.
                    Dim colDate As Date = CDate(colName.Split(CChar(" "))(2))

                    sqlSt = "SELECT * FROM Absence_Delay where AbDate='" & colDate.ToString("yyyy/MM/dd") & "' and Suspended_home=1 and StudentID=" & StudentID


                    Dim dt As DataTable
                    dt = CType(RunSqlAccessR(sqlSt, -10, 0), DataTable)

                    If dt.Rows.Count > 0 Then
                        ' The row index is Period - 1, so period 1 colours row 0 in the day
                        ' column.
                        For Each row1 As DataRow In dt.Rows


                            '...Set the cell style to "Brown"...
                            .Item(column.Name, CInt(row1("Period") - 1)).Style.BackColor = Color.Brown
                        Next
                    End If

                Catch ex As Exception

                End Try
            Next
theEnd:
        End With
    End Sub

    Private Sub dgvWeek_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvWeek.SizeChanged
    End Sub


    Private Sub dgvTotals_DataSourceChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvTotals.DataSourceChanged
        For Each r As DataGridViewRow In dgvTotals.Rows

            Try
                ' A missing column or a non-Boolean value throws and is ignored, leaving the row
                ' uncoloured.
                If CBool(r.Cells("Αδ. Εξόδου").Value) Then
                    '...Format all totals with exit-permission...
                    For Each c As DataGridViewCell In r.Cells
                        c.Style.BackColor = Color.PaleVioletRed
                    Next

                End If
            Catch ex As Exception

            End Try

            ' In per-student mode rows carry no single period, so the suspension check is skipped.
            If Not rbCountPerStudent.Checked Then

                Dim date_ As Date = dtpTotals.Value

                '...Create a datatable to hold the selected studentIds of students
                Dim StudentIdFiltered As EnumerableRowCollection(Of [Object]) = From st In Students_ Where st("StudentID") = CInt(r.Cells("AM").Value) Select st("StudentID")

                '...Insert StudentID into variable
                Dim StudentID As Integer = CInt(StudentIdFiltered.FirstOrDefault())

                Dim periodFrom As Integer = CInt(r.Cells("Περίοδος").Value)

                ' Checks for a suspension on the dtpTotals date in this row's own period. The
                ' brown is applied after the exit-permission colour, so it overrides it.
                Dim sqlAllPeriodsDelayed As String = "SELECT * FROM Absence_Delay where AbDate='" & date_.ToString("yyyy/MM/dd") & "' And Period=" & periodFrom & " and Suspended_home=1 and StudentID=" & StudentID


                Dim info As DataTable = CType(RunSqlAccessR(sqlAllPeriodsDelayed, -10, 0), DataTable)

                '...If the student is suspended in this period...
                If info.Rows.Count > 0 Then
                    For Each c As DataGridViewCell In r.Cells
                        '...Set the cell style to "Brown"...
                        c.Style.BackColor = Color.Brown
                    Next

                End If

            End If

        Next
        ' Column sizing is applied only after every row has been coloured.
        dgvTotals.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
    End Sub

    Private Sub rbWeek_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbWeekSubject.CheckedChanged, rbWeekSynd.CheckedChanged, rbWeekTeacher.CheckedChanged
        ' CheckedChanged fires for the button being unchecked as well, so ShowWeek runs only for
        ' the newly checked one, and only if it has a caption.
        If sender.text <> "" Then
            If sender.checked Then
                ShowWeek()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Locks GroupBox1 and recomputes while intermediate mode is selected, in the same way as the
    ''' per-student button.
    ''' </summary>
    Private Sub rbIntermediate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbIntermediate.CheckedChanged
        If rbIntermediate.Checked Then
            GroupBox1.Enabled = False
            showTotals()
        Else
            GroupBox1.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' Moves the week to the date and time read from the SQL server.
    ''' </summary>
    Private Sub cmdCurrentWeek_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCurrentWeek.Click
        dtpFrom.Value = GetDateTimeFromSQLServer()
    End Sub


    Private Sub dgvTotals_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvTotals.LostFocus
        ' The handler is detached while the selection is cleared, so clearing does not run the
        ' grid-navigation logic. It is then attached again.
        RemoveHandler dgvTotals.SelectionChanged, AddressOf dgvTotals_SelectionChanged
        dgvTotals.ClearSelection()
        AddHandler dgvTotals.SelectionChanged, AddressOf dgvTotals_SelectionChanged
    End Sub

    ''' <summary>
    ''' Runs on the worker thread, so CopyTableAbsence_ should not touch form controls.
    ''' </summary>
    Private Sub bwCopyTableAbsence_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwCopyTableAbsence.DoWork
        CopyTableAbsence_()

    End Sub

    ''' <summary>
    ''' Runs after the copy finishes, on the thread that started the worker (here the timer's UI
    ''' thread), so showTotals can update the grids.
    ''' </summary>
    Private Sub bwCopyTableAbsence_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwCopyTableAbsence.RunWorkerCompleted
        showTotals()
    End Sub


    Private Sub dgvTotals_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvTotals.SelectionChanged
        If Not IsNothing(dgvTotals.CurrentRow) Then

            ' dgvWeek stays disabled while the class and student grids are being changed, and is
            ' enabled again before the student handler rebuilds it.
            dgvWeek.Enabled = False
            Dim classId As String = CStr(dgvTotals.CurrentRow.Cells("Τάξη").Value)
            Dim studId As String = CStr(dgvTotals.CurrentRow.Cells("AM").Value)
            Dim dateF As Date = dtpTotals.Value
            ' Showing dtpTo switches dgvWeek handling to week mode for the date taken from
            ' dtpTotals.
            dtpTo.Visible = True
            dtpTo.Enabled = True
            dtpFrom.Value = dateF

            dgvClasses.ClearSelection()
            '...Display class in dgvClasses...
            For Each r As DataGridViewRow In dgvClasses.Rows
                ' Compares the class name late-bound with the Τάξη text. If nothing matches, no
                ' class is selected, but the class handler is still called.
                If r.Cells("Τμήμα").Value = classId Then
                    dgvClasses.Rows(r.Index).Selected = True
                    dgvClasses.CurrentCell = r.Cells("Τμήμα")
                    Exit For
                End If
            Next
            ' The handler is called directly with Nothing for e, so it must not depend on its
            ' event arguments.
            dgvClasses_SelectionChanged(dgvClasses, Nothing)

            dgvStudents.ClearSelection()
            '...Display student in dgvStudents...
            For Each r As DataGridViewRow In dgvStudents.Rows
                If r.Cells("AM").Value = studId Then
                    dgvStudents.Rows(r.Index).Selected = True
                    dgvStudents.CurrentCell = r.Cells("AM")
                    Exit For
                End If
            Next
            dgvWeek.Enabled = True

            ' Called last so that the week view is built for the student who was just selected.
            dgvStudents_SelectionChanged(dgvStudents, Nothing)
        End If
    End Sub


    Private Sub tmrLoadAbsenceAndTotals_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrLoadAbsenceAndTotals.Tick
        ' RunWorkerAsync throws while the worker is still running, so ticks that arrive during a
        ' copy are skipped.
        If Not bwCopyTableAbsence.IsBusy Then bwCopyTableAbsence.RunWorkerAsync()
    End Sub


End Class
