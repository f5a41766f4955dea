' Handles the substitutes form's buttons and grid events: export, the teacher and totals dialogs,
' re-colouring after sorts, grid setup when data sources change, and printing. Selecting a teacher
' in dgvP_R or a substitutor cell in dgvCoChanges queries TimeTable_ for that person's periods on
' the weekday of DateTimePicker1 and shows them in dgvDayProg. The affected period is then marked
' in red. Printing resets the shared fields NextPage, CurrRecord and CurrPage and sets
' Print_Choice before PrintSubstitutes builds the document. Option Strict Off lets handlers reach
' members such as Columns, Focus and name through a sender typed as Object.
Option Strict Off

Partial Public Class FrmSubstitutes
    Inherits System.Windows.Forms.Form

    Private Sub CmdExportToExcel_Click(sender As Object, e As EventArgs) Handles cmdExportToExcel.Click

        ' The wait cursor stays on through the refresh, the export and the query below, and is set
        ' back to the default at the end of the handler.
        Me.Cursor = Cursors.WaitCursor

        autoUpdatemaxDateToViewSubstitutes()

        SubExportDGVtoExcel(dgvAbscent, DateTimePicker1.Value)


        ' Rows are matched on the text in column dte, so a row is selected only when its stored
        ' text equals this "yyyy/MM/dd" string exactly.
        Dim MyDateToString = DateTimePicker1.Value.ToString("yyyy/MM/dd")

        Dim MySubstitutions = From Substitutes In Substitutes_ Where Substitutes.Field(Of String)("dte") = MyDateToString Select FullName = Substitutes("FullName"), Period = Substitutes("Period")

        Dim DataTable1 = New DataTable
        'Ονόματα στηλών που αντιστοιχούν στο print time table
        DataTable1.Columns.Add("FullName", System.Type.GetType("System.String"))
        ' Period is typed Int32, so each value copied in below must convert to an integer when the
        ' row is filled.
        DataTable1.Columns.Add("Period", System.Type.GetType("System.Int32"))

        For Each NewRow In MySubstitutions
            Dim NewDataRow As DataRow = DataTable1.NewRow()
            NewDataRow("FullName") = NewRow.FullName
            NewDataRow("Period") = NewRow.Period
            DataTable1.Rows.Add(NewDataRow)
        Next

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub CmdEditTeachers_Click(sender As Object, e As EventArgs) Handles cmdEditTeachers.Click

        ' frmSubEditTeachers is used through its default instance; disposing it after the modal
        ' dialog closes makes the next access create a fresh form.
        frmSubEditTeachers.ShowDialog()
        frmSubEditTeachers.Dispose()
    End Sub
    Private Sub DgvCoChanges_Sorted(sender As Object, e As EventArgs) Handles dgvCoChanges.Sorted

        ' Sorting reorders the rows, so colour codes set on rows by position no longer line up and
        ' are applied again.
        AddColourCodesToReplacements()


    End Sub
    Private Sub DgvP_R_Sorted(sender As Object, e As EventArgs) Handles dgvP_R.Sorted


        ' The colours for dgvP_R are worked out from the column and row of the cell currently
        ' selected in dgvAbscent.
        AddColourCodesTodgvP_R(dgvAbscent.CurrentCell.ColumnIndex, dgvAbscent.CurrentCell.RowIndex)

    End Sub

    Private Sub CmdTotals_Click(sender As Object, e As EventArgs) Handles cmdTotals.Click

        ' The flag is set before the dialog opens, so the totals form already holds it when it is
        ' shown.
        Melvirel.frmSubTotals.ShowOnlyMe = False

        Melvirel.frmSubTotals.ShowDialog()
        Melvirel.frmSubTotals.Dispose()

    End Sub
    Private Sub Object_MouseEnter(sender As Object, e As EventArgs) Handles dgvTeachers.MouseEnter, dgvAbscent.MouseEnter, DateTimePicker1.MouseEnter, dgvP_R.MouseEnter, dgvDayProg.MouseEnter, dgvCoChanges.MouseEnter, dudMaxOut.MouseEnter
        ' Focusing the control under the pointer lets it take keyboard and mouse wheel input
        ' without a click first.
        sender.Focus()
    End Sub

    Private Sub Dgv_DataSourceChanged(sender As Object, e As EventArgs) Handles dgvTeachers.DataSourceChanged, dgvAbscent.DataSourceChanged, dgvP_R.DataSourceChanged, dgvDayProg.DataSourceChanged, dgvPrint.DataSourceChanged
        ' Every grid listed here fills its width, with each column at least 100 pixels wide.
        sender.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

        For i = 0 To sender.Columns.Count - 1

            sender.Columns(i).MinimumWidth = 100

            If sender.name <> "dgvP_R" Then
                'στην περίπτωση dgvP_R δεν απενεργοποιείται η ταξινόμηση.
                sender.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
            End If
        Next i

        ' When dgvAbscent has no rows, the label and the day program are cleared, so no teacher
        ' from an earlier list stays on screen.
        If dgvAbscent.RowCount = 0 Then
            lblTeacherName.Text = ""
            dgvDayProg.DataSource = Nothing
        End If
    End Sub
    Private Sub DgvCoChanges_DataSourceChanged(sender As Object, e As EventArgs) Handles dgvCoChanges.DataSourceChanged

        ' dgvCoChanges only has sorting turned off; it gets no Fill mode or minimum width.
        For i = 0 To sender.Columns.Count - 1
            sender.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
        Next i

    End Sub
    Private Sub DgvP_R_SelectionChanged(sender As Object, e As EventArgs) Handles dgvP_R.SelectionChanged


        ' CurrentRow is Nothing when the grid is empty or has no current cell, and then the day
        ' program is left as it is.
        If Not IsNothing(dgvP_R.CurrentRow) Then

            Dim stTeacherName As String

            stTeacherName = dgvP_R.CurrentRow.Cells("Όνομα").Value

            ShowTeacherDayProg(stTeacherName)

        End If


    End Sub


    ''' <summary>
    ''' Builds a one-column table headed by the weekday name, with one row per period of the
    ''' teacher, ordered by Period. Row i therefore holds the (i+1)th period found for that day.
    ''' </summary>
    Private Sub ShowTeacherDayProg(ByVal stTeacherName As String)

        Dim MyDayName As String = GetDayNameByDate(DateTimePicker1.Value)

        ' TimeTable_ is filled on first use by CopyTableTimeTable_.
        If IsNothing(TimeTable_) Then
            CopyTableTimeTable_()
        End If
        'Creates a new datatable with columns the Weekday, that contains information only for the selected teacher dates

        Dim DataTable1 = New DataTable

        DataTable1.Columns.Add(MyDayName, System.Type.GetType("System.String"))

        Dim MyQuery = From TimeTable In TimeTable_ Where TimeTable.Field(Of String)("Day") = MyDayName AndAlso TimeTable.Field(Of String)("TeacherName") = stTeacherName Order By TimeTable("Period") Select TimeTable("TmSynd")

        For Each NewRow In MyQuery
            Dim NewDataRow As DataRow = DataTable1.NewRow()

            NewDataRow(MyDayName) = NewRow
            DataTable1.Rows.Add(NewDataRow)

        Next

        lblTeacherName.Text = stTeacherName

        ' An empty result unbinds dgvDayProg instead of leaving the previous teacher's periods on
        ' show.
        If DataTable1.Rows.Count > 0 Then

            dgvDayProg.DataSource = DataTable1
            dgvDayProg.ClearSelection()
            dgvDayProg.AutoResizeColumns()
            If Not (IsNothing(dgvAbscent.CurrentCell)) Then
                ' The dgvAbscent column index minus one is used as the row in dgvDayProg. For
                ' example, with column 3 selected, row 2 (the third period) turns red. Column 0 is
                ' skipped, and the index must be below RowCount.
                If dgvAbscent.CurrentCell.ColumnIndex > 0 AndAlso dgvDayProg.RowCount > dgvAbscent.CurrentCell.ColumnIndex - 1 Then
                    dgvDayProg(MyDayName, dgvAbscent.CurrentCell.ColumnIndex - 1).Style.BackColor = Color.Red
                End If
            End If

        Else
            dgvDayProg.DataSource = Nothing
        End If

    End Sub


    Private Sub DgvCoChanges_SelectionChanged(sender As Object, e As EventArgs) Handles dgvCoChanges.SelectionChanged

        If Not IsNothing(dgvCoChanges.CurrentCell) Then

            Dim SelectedColumn As Integer = dgvCoChanges.CurrentCell.ColumnIndex
            Dim SelectedRow As Integer = dgvCoChanges.CurrentCell.RowIndex


            'The offset from the selected substitutor in dgvCoChanges to the change
            If SelectedColumn + 3 < sender.columncount Then

                Dim SubstitutorColumnHeader, FinalHourColumnHeader, InitialHourColumnHeader As String

                SubstitutorColumnHeader = dgvCoChanges.Columns(SelectedColumn).Name
                FinalHourColumnHeader = dgvCoChanges.Columns(SelectedColumn + 1).Name
                InitialHourColumnHeader = dgvCoChanges.Columns(SelectedColumn + 3).Name

                ' Falls back to the first substitutor's columns when the selected column is
                ' neither substitutor column, or the row's second substitutor is DBNull. Otherwise
                ' the selected column's neighbours give the new period (+1) and the old period
                ' (+3).
                If (SubstitutorColumnHeader <> "Αντικαταστάτης 2" And SubstitutorColumnHeader <> "Αντικαταστάτης 1") Or (IsDBNull(dgvCoChanges("Αντικαταστάτης 2", SelectedRow).Value)) Then
                    SubstitutorColumnHeader = "Αντικαταστάτης 1"
                    FinalHourColumnHeader = "Περίοδος Νέα 1"
                    InitialHourColumnHeader = "Περίοδος Παλιά 1"
                End If


                Dim MyDayName As String = GetDayNameByDate(DateTimePicker1.Value)
                'Displays the day program this substitutor should substitute for
                Dim MySubstitutorName As String = dgvCoChanges(SubstitutorColumnHeader, SelectedRow).Value

                Dim MyQuery = From TimeTable In TimeTable_ Where TimeTable.Field(Of String)("Day") = MyDayName AndAlso TimeTable.Field(Of String)("TeacherName") = MySubstitutorName Order By TimeTable("Period") Select TimeTable("TmSynd")

                'Creates a new datatable with columns the Weekday,
                'that contains information only for the selected substitutor's replacing dates


                Dim DataTable1 = New DataTable

                DataTable1.Columns.Add(MyDayName, System.Type.GetType("System.String"))


                For Each NewRow In MyQuery

                    Dim NewDataRow As DataRow = DataTable1.NewRow()

                    NewDataRow(MyDayName) = NewRow
                    DataTable1.Rows.Add(NewDataRow)
                Next

                lblTeacherName.Text = MySubstitutorName

                'The following code is used to select the appropriate row at the dgvP_R dataGridView based on the row selection of the dgvCoChanges dataGridView
                For Each row As DataGridViewRow In dgvP_R.Rows
                    ' The match uses Contains, so a name that is part of a longer name also
                    ' matches. Each match moves the current cell and calls the dgvP_R handler, and
                    ' the last match wins.
                    If row.Cells("Όνομα").Value.ToString().Contains(MySubstitutorName) Then
                        dgvP_R.CurrentCell = row.Cells("Όνομα")
                        ' The direct call fills dgvDayProg with the teacher's own program, but
                        ' dgvDayProg is bound just below to the table built here.
                        DgvP_R_SelectionChanged(dgvP_R, Nothing)
                    End If
                Next

                'Sets the data source
                dgvDayProg.DataSource = DataTable1
                dgvDayProg.ClearSelection()
                dgvDayProg.AutoResizeColumns()

                'Colours the appropriate column position with red to indicate the change of position if the hours movements are hours of the same day.
                If dgvDayProg.RowCount > 0 Then
                    ' Periods are 1-based and rows 0-based. For example, a new period of 4 maps to
                    ' row 3, and is used only if fewer than 4 is not more than RowCount.
                    If dgvCoChanges((FinalHourColumnHeader), SelectedRow).Value - 1 < dgvDayProg.RowCount Then
                        ' The new slot is painted red and given the class or co-teaching text
                        ' taken from the selected change row.
                        dgvDayProg(MyDayName, dgvCoChanges((FinalHourColumnHeader), SelectedRow).Value - 1).Style.BackColor = Color.Red
                        'Paints the text of the column structure
                        dgvDayProg(MyDayName, dgvCoChanges((FinalHourColumnHeader), SelectedRow).Value - 1).Value = dgvCoChanges(("Τμήμα/Συνδιδασκαλία"), SelectedRow).Value
                    End If

                    Dim OldGridFont As Font
                    OldGridFont = dgvCoChanges.DefaultCellStyle.Font
                    If dgvCoChanges((InitialHourColumnHeader), SelectedRow).Value - 1 < dgvDayProg.RowCount Then
                        ' The old period's cell gets a strikethrough copy of dgvCoChanges' default
                        ' font, so the moved hour shows both where it was and where it goes.
                        dgvDayProg(MyDayName, dgvCoChanges((InitialHourColumnHeader), SelectedRow).Value - 1).Style.Font = New Font(OldGridFont, FontStyle.Strikeout)
                    End If

                End If
            End If

        Else
        End If

    End Sub
    Private Sub CmdPrint_Click(sender As Object, e As EventArgs) Handles cmdPrint.Click

        autoUpdatemaxDateToViewSubstitutes()
        ' The paging fields are reset before every job, so a new print starts at page 1 and record
        ' 0.
        NextPage = False
        CurrRecord = 0
        CurrPage = 1
        Print_Choice = 1 ' Use the Substitutes table datatable and set that in each Print event following the choice list box

        PrintSubstitutes()

    End Sub

    Sub PrintSubstitutes()

        Dim pd As Printing.PrintDocument = New Printing.PrintDocument()

        ' Any Print_Choice other than 2 prints through PrintDocument2_PrintPage.
        If Print_Choice = 1 Then
            'PRINT TEACHERS
            AddHandler pd.PrintPage, AddressOf PrintDocument2_PrintPage
        ElseIf Print_Choice = 2 Then
            'PRINT CLASS TEACHERS
            AddHandler pd.PrintPage, AddressOf PrintDocument3_PrintPage
        Else
            AddHandler pd.PrintPage, AddressOf PrintDocument2_PrintPage
        End If


        Dim PrintDialog1 As PrintDialog = New PrintDialog()
        pd.DefaultPageSettings.Landscape = True

        ' Margins are in hundredths of an inch, so 54 gives 0.54 inch at the sides and 50 gives
        ' 0.5 inch at the top and bottom.
        pd.DefaultPageSettings.Margins.Left = 54
        pd.DefaultPageSettings.Margins.Right = 54
        pd.DefaultPageSettings.Margins.Top = 50
        pd.DefaultPageSettings.Margins.Bottom = 50
        'a4 = 8.27 X 11.69 inches 

        PrintDialog1.Document = pd

        Dim dr As DialogResult
        dr = PrintDialog1.ShowDialog()

        If dr = System.Windows.Forms.DialogResult.OK Then

            ' Takes the first A4 size the chosen printer offers. If it has none, the printer's
            ' default size stays.
            For i As Integer = 0 To pd.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
                If pd.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = Drawing.Printing.PaperKind.A4 Then
                    pd.DefaultPageSettings.PaperSize = _
                                        pd.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                    Exit For
                End If
            Next

            pd.Print()

        Else
            ' Cancelling the print dialog opens a preview of the same document instead of
            ' printing.
            Dim PrintPreviewDialog1 As New PrintPreviewDialog()
            PrintPreviewDialog1.Document = pd
            PrintPreviewDialog1.ShowDialog()
            PrintPreviewDialog1.Dispose()

        End If
        ' Both dialogs and the document are disposed once printing or preview is done, since each
        ' call creates new ones.
        PrintDialog1.Dispose()
        pd.Dispose()


    End Sub

End Class
