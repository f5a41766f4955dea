' Starts the form's print jobs and opens its helper dialogs for the activities grid.
' PrintStudentList and PrintEntypoDrasis set up the same kind of job: they reset the shared PageNo
' and LastRec counters, build an A4 PrintDocument with fixed margins and show a PrintDialog. The
' page is drawn by PrintDocument2_PrintPage or PrintDocument3_PrintPage.
' CmdPrintEntypoDrasis_Click fills ListOfActivitiesToPrint from the selected visible rows whose
' activity has IncludeInDDK=1, then resets the activity and student indices before printing. Grid
' and filter events switch the row buttons on or off and rerun FilterActivities.
Partial Public Class FrmActivities
    Inherits System.Windows.Forms.Form

    Public Sub PrintStudentList()
        ' PageNo and LastRec are form state shared with the PrintPage handler, so they are reset
        ' here to make each new job start from page 1 and record 0.
        PageNo = 1
        LastRec = 0

        Dim MyDoc As New Printing.PrintDocument()
        AddHandler MyDoc.PrintPage, AddressOf PrintDocument2_PrintPage

        Dim objPrintDlg As New PrintDialog()

        ' Takes the first paper size whose Kind is A4; if the printer lists none, the document
        ' keeps the printer's default paper.
        For i = 0 To MyDoc.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If MyDoc.DefaultPageSettings.PrinterSettings.PaperSizes().Item(i).Kind = Printing.PaperKind.A4 Then
                MyDoc.DefaultPageSettings.PaperSize = MyDoc.DefaultPageSettings.PrinterSettings.PaperSizes().Item(i)
                Exit For
            End If
        Next

        ' Margins are in hundredths of an inch, so 54 is about 0.54 inch at the sides and 50 is
        ' 0.5 inch at top and bottom.
        MyDoc.DefaultPageSettings.Margins.Left = 54
        MyDoc.DefaultPageSettings.Margins.Right = 54
        MyDoc.DefaultPageSettings.Margins.Top = 50
        MyDoc.DefaultPageSettings.Margins.Bottom = 50

        objPrintDlg.Document = MyDoc

        Dim result As DialogResult = objPrintDlg.ShowDialog

        ' Any result other than OK, Cancel included, opens a preview of the same document instead
        ' of ending the job.
        If result = DialogResult.OK Then
            MyDoc.Print()
        Else
            Dim PriView As New PrintPreviewDialog
            PriView.Document = MyDoc
            PriView.ShowDialog()
        End If
    End Sub

    Private Sub CmdDDK_Click(sender As Object, e As EventArgs) Handles cmdDDK.Click
        Dim SQL As String
        SQL = "SELECT * FROM Settings"

        ' The Settings table is reloaded into Settings_ just before FrmDDK opens.
        Settings_ = RunSqlAccessR(SQL)

        Me.Cursor = Cursors.WaitCursor

        With FrmDDK
            .ShowDialog()
            ' Disposing the default form instance after the modal dialog closes means the next use
            ' of FrmDDK creates a fresh form.
            .Dispose()
        End With

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CbTeacher_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbTeacher.SelectedIndexChanged
        FilterActivities()
    End Sub

    Private Sub ChkDate_CheckedChanged(sender As Object, e As EventArgs) Handles chkDate.CheckedChanged
        ' The date picker is usable only while the date filter box is checked.
        dtpDate.Enabled = chkDate.Checked
        FilterActivities()
    End Sub

    Private Sub DgvActivities_CurrentCellChanged(sender As Object, e As EventArgs) Handles dgvActivities.CurrentCellChanged
        ' These four buttons need a current row, so all are disabled when the grid has none.
        cmdEditActivity.Enabled = Not IsNothing(dgvActivities.CurrentRow)
        cmdCopyActivity.Enabled = Not IsNothing(dgvActivities.CurrentRow)
        cmdDeleteActivity.Enabled = Not IsNothing(dgvActivities.CurrentRow)
        cmdPrintStudentList.Enabled = Not IsNothing(dgvActivities.CurrentRow)
    End Sub

    Private Sub CmdAbsence_Click(sender As Object, e As EventArgs) Handles cmdAbsence.Click
        Me.Cursor = Cursors.WaitCursor
        If IsNothing(dgvActivities.CurrentRow) Then
            MessageBox.Show("Δεν έχετε επιλέξει Δραστηριότητα.", "Ακύρωση Καταχώρισης Απουσιών", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification, False)
            ' The cursor is restored before leaving early, or it would stay as the wait cursor.
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        With FrmActivities_Absence
            ' The ActivityID must be set before ShowDialog so the dialog opens on the chosen
            ' activity.
            .ActivityID = dgvActivities.CurrentRow.Cells("ActivityID").Value
            .ShowDialog()
            .Dispose()
        End With
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdPrintEntypoDrasis_Click(sender As Object, e As EventArgs) Handles cmdPrintEntypoDrasis.Click
        Dim SQL1 As String
        Dim DataTable1 As DataTable

        Me.Cursor = Cursors.WaitCursor

        CopyTableActivities_Categories_()

        'Ελέγχω αν οι Δραστηριότητες που έχει επιλέξει για εκτύπωση ο Χρήστης ανήκουν στο ΔΔΚ.
        'Αν ναι 'Τις καταχωρίζω στην λίστα ListOfActivitiesToPrint()
        'Αν όχι 'τις αγνοώ

        ListOfActivitiesToPrint = Nothing

        ' Only visible selected rows count, and each one runs its own query. For example, 3
        ' selected rows of which 2 have IncludeInDDK=1 give a list of 2 IDs.
        For Each dr As DataGridViewRow In Me.dgvActivities.SelectedRows
            If dr.Visible Then
                SQL1 = "SELECT ActCategoryID FROM Activities WHERE IncludeInDDK=1 AND [ActivityID]=" & CInt(dr.Cells("ActivityID").Value)
                DataTable1 = RunSqlAccessR(SQL1)
                If DataTable1.Rows.Count > 0 Then
                    If IsNothing(ListOfActivitiesToPrint) Then
                        ReDim ListOfActivitiesToPrint(0)
                        ListOfActivitiesToPrint(0) = dr.Cells("ActivityID").Value
                    Else
                        ' ReDim Preserve takes an upper bound, so passing Length grows the array
                        ' by one. A list of length 2 becomes 3, and the new ID goes at index 2.
                        ReDim Preserve ListOfActivitiesToPrint(ListOfActivitiesToPrint.Length)
                        ListOfActivitiesToPrint(ListOfActivitiesToPrint.Length - 1) = dr.Cells("ActivityID").Value
                    End If
                End If
            End If
        Next

        ' Nothing here means no selected row qualified, so nothing is printed.
        If Not IsNothing(ListOfActivitiesToPrint) Then
            ActivityToprintIndx = 0
            StudentToPrintIndx = 0
            PrintEntypoDrasis()
        Else
            MsgBox("Δεν έχετε επιλέξει δραστηριότητα που να αξιολογείται στα πλαίσια το Δ.Δ.Κ", vbInformation, "Επιλέξτε δραστηριότητα")
        End If

        Me.Cursor = Cursors.Default
    End Sub

    Public Sub PrintEntypoDrasis()

        PageNo = 1
        LastRec = 0

        Dim MyDoc As New Printing.PrintDocument()
        ' The setup matches PrintStudentList, but pages are drawn by PrintDocument3_PrintPage.
        AddHandler MyDoc.PrintPage, AddressOf PrintDocument3_PrintPage

        Dim objPrintDlg As New PrintDialog()

        For i = 0 To MyDoc.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If MyDoc.DefaultPageSettings.PrinterSettings.PaperSizes().Item(i).Kind = Printing.PaperKind.A4 Then
                MyDoc.DefaultPageSettings.PaperSize = MyDoc.DefaultPageSettings.PrinterSettings.PaperSizes().Item(i)
                Exit For
            End If
        Next

        MyDoc.DefaultPageSettings.Margins.Left = 54
        MyDoc.DefaultPageSettings.Margins.Right = 54
        MyDoc.DefaultPageSettings.Margins.Top = 50
        MyDoc.DefaultPageSettings.Margins.Bottom = 50

        objPrintDlg.Document = MyDoc

        Dim result As DialogResult = objPrintDlg.ShowDialog

        If result = DialogResult.OK Then
            MyDoc.Print()
        Else
            Dim PriView As New PrintPreviewDialog
            PriView.Document = MyDoc
            PriView.ShowDialog()
        End If

    End Sub

End Class
