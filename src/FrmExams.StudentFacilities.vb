' Event handlers on the exams form for the supervision-by-room grid, the totals grid, teacher
' availability, special-needs facilities and a printed room catalog. Sorting the rooms grid offers
' to save pending edits and then reloads and recolours it, while changing the count date drops
' pending edits and rebuilds the room and extra-supervision grids. Right-clicking an availability
' column header builds a copy menu, and the chosen item's text is parsed again to find the source
' and target columns. Printing resets the shared page and record counters before the page handler
' runs.
Imports System.Data.OleDb
Imports excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices


Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    Private Sub dgvRoomsForExams_Sorted(sender As Object, e As EventArgs) Handles dgvRoomsForExams.Sorted
        ' The changed flag is set elsewhere; sorting reorders rows, so unsaved edits are offered
        ' for saving before the grid is reloaded from stored data.
        If dgvRoomsForExams_Changed = True Then
            If MsgBox("Υπάρχουν αλλαγές που δεν έχετε αποθηκεύσει." & vbCrLf &
                    "Θέλετε να αποθηκεύσετε τις αλλαγές;", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Αποθήκευση") = MsgBoxResult.Yes Then
                CmdSaveSups_Click(Nothing, Nothing)
            End If
        End If
        ' Reloading from saved data after a sort discards any edits the user declined to save, and
        ' the colouring is then reapplied to the reloaded rows.
        LoadSavedSups()
        ColorRoomsWithFacilities()
    End Sub

    Private Sub dgvTotals_Sorted(sender As Object, e As EventArgs) Handles dgvTotals.Sorted
        LoaddgvTotals(True)
    End Sub
    Private Sub dgvTeacherAvailability_MouseDown(sender As Object, e As MouseEventArgs) Handles dgvTeacherAvailability.MouseDown
        If e.Button = MouseButtons.Right Then
            Me.Cursor = Cursors.WaitCursor

            Dim currentMouseOverRow As Integer
            Dim currentMouseOverCol As Integer

            ' Commits a pending checkbox edit so the copy works on current values.
            dgvTeacherAvailability.EndEdit()
            ' Items from an earlier right-click are removed so the menu never stacks old entries.
            dgvTeacherAvailabilityContextMenu.Items.Clear()

            Dim hti =
                dgvTeacherAvailability.HitTest(e.X, e.Y)

            currentMouseOverCol = hti.ColumnIndex


            ' Only clicks in the header band get a menu; clicks on data rows fall through with no
            ' menu.
            If hti.RowIndex = -1 Then
                Select Case hti.Type
                    Case DataGridViewHitTestType.Cell
                        'no menu
                    Case DataGridViewHitTestType.RowHeader
                    Case DataGridViewHitTestType.ColumnHeader
                        'A column header is clicked...

                        Dim sCopyTo = dgvTeacherAvailability.Columns(hti.ColumnIndex).HeaderText 'To
                        dgvTeacherAvailability.ContextMenuStrip = dgvTeacherAvailabilityContextMenu
                        dgvTeacherAvailabilityContextMenu.Items.Add("Αντιγραφή...")
                        Dim mni As ToolStripItem
                        mni = dgvTeacherAvailabilityContextMenu.Items.Item(0)

                        Dim mnis As ToolStripItem() = Nothing
                        For Each col As DataGridViewColumn In dgvTeacherAvailability.Columns

                            Dim sCopyFrom = col.HeaderText  'From
                            ' The name column and the clicked column itself are never offered as
                            ' copy sources.
                            If (sCopyFrom <> "Ονοματεπώνυμο") And (sCopyFrom <> sCopyTo) Then
                                If Not IsNothing(sCopyFrom) Then
                                    If IsNothing(mnis) Then
                                        ' The array starts with one slot and grows by one per
                                        ' source, so mnis ends holding exactly one item per valid
                                        ' source column.
                                        ReDim mnis(0)
                                    Else
                                        ReDim Preserve mnis(mnis.Length)
                                    End If

                                    ' The item text has the form "από " + source + " σε " +
                                    ' target, which the click handler below splits by fixed
                                    ' positions.
                                    mnis(mnis.Length - 1) = New ToolStripMenuItem("από " & sCopyFrom & " σε " & sCopyTo, Nothing, AddressOf dgvTeacherAvailabilityContextMenu_SubItemClicked)

                                End If
                            End If

                        Next
                        ' If no other day column qualifies, the "copy" entry is left with no
                        ' submenu.
                        If Not IsNothing(mnis) Then
                            CType(mni, ToolStripMenuItem).DropDownItems.AddRange(mnis)
                        End If

                    Case DataGridViewHitTestType.None 'mouse is in the small square at left bottom of the columns headers...

                End Select
            End If
            Me.Cursor = Cursors.Default

        End If
    End Sub

    Private Sub dgvTeacherAvailabilityContextMenu_SubItemClicked(sender As Object, e As EventArgs)
        Dim mnel As String
        Dim sFrom As String
        Dim sTo As String

        mnel = sender.ToString()
        ' "από " takes 4 characters, so the source starts at position 5; " σε " adds 4 more after
        ' a 17-character source, so the target starts at 4+17+4+1 = 26. Both offsets assume every
        ' header is exactly 17 characters long.
        sFrom = Mid(mnel, 4 + 1, 17)
        sTo = Mid(mnel, 25 + 1, 17)
        For Each row As DataGridViewRow In dgvTeacherAvailability.Rows
            ' Any state other than Unchecked, including Indeterminate, is copied as Checked, so
            ' the target column ends up holding only Checked or Unchecked.
            If dgvTeacherAvailability(sFrom, row.Index).Value <> CheckState.Unchecked Then
                dgvTeacherAvailability(sTo, row.Index).Value = CheckState.Checked
            Else
                dgvTeacherAvailability(sTo, row.Index).Value = CheckState.Unchecked
            End If
        Next
    End Sub

    Private Sub dtpStartCountDate_ValueChanged(sender As Object, e As EventArgs) Handles dtpStartCountDate.ValueChanged
        allowAutoChangedtpStartCountDate = False
        Dim bChanged As Boolean = False 'not used
        ' The changed flag is cleared with no save prompt, so edits for the previous date are
        ' dropped before the grids are rebuilt for the new date.
        dgvRoomsForExams_Changed = False
        CleanSups()
        LoaddgvRoomsPerDate()

        LoaddgvExtraSup()

    End Sub
    Private Sub btnAutoDiefkolinsis_Click(sender As Object, e As EventArgs) Handles btnAutoDiefkolinsis.Click
        If MessageBox.Show("Σίγουρα θέλετε να φορτώσετε δεδομένα από την Ειδική Αγωγή για τις διευκολύνσεις; Η διαδικασία φορτώνει δεδομένα ΜΟΝΟ για τους μαθητές με κωδικό διευκόλυνσης 1, ΔΕΝ χρησιμοποιεί κωδικούς διευκολύνσεων που έχουν ήδη χρησιμοποιηθεί (άρα βάζει τους νέους μαθητές σε ξεχωριστές αίθουσες) και δεν είναι αναστρέψιμη.", "Φόρτωση Διευκολύνσεων", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            AutoLoadDiefkolinseis()
            Me.Cursor = Cursors.Default

        End If
    End Sub

    Private Sub btnResetFacilities_Click(sender As Object, e As EventArgs) Handles btnResetFacilities.Click
        If MessageBox.Show("Σίγουρα θέλετε να διαγράψετε όλα τα δεδομένα για τις διευκολύνσεις; Η διαδικασία δεν είναι αναστρέψιμη.", "Διαγραφή Διευκολύνσεων", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            Me.Cursor = Cursors.WaitCursor


            ' Every student is put back to facility code 1, the code the auto-load button treats
            ' as the starting point.
            Dim sSql As String = "UPDATE tblExams_Students SET facilities = 1"

            RunSqlAccessR(sSql, -10, 0)

            ' The grid is reloaded so it shows the reset values.
            LoadStudentParameters()
            Me.Cursor = Cursors.Default

        Else
            MessageBox.Show("Η διαδικασία διαγραφής ακυρώθηκε.", "Ακύρωση διαγραφής", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If

    End Sub

    Private Sub dgvStudentParameters_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvStudentParameters.CellDoubleClick
        ' The extra-duties table is copied once, on first use, and reused on later double-clicks.
        If IsNothing(tblExtraDuties_) Then
            CopyTabletblExtraDuties_()
        End If
        Dim dtProtTop = (From dt In tblExtraDuties_
                     Where dt("dtTeacherName") = TeacherName _
                                                      And dt("dtApproved") = 1
                     Select dt("dtType")).Distinct.ToList

        ' Editing is allowed only when the current teacher has an approved duty of type 17 or
        ' UserPrivilages returns 0.
        If dtProtTop.Contains(17) Or UserPrivilages() = 0 Then
            Dim DiefkolinseisID As Integer = -1
            Dim ΑΜ As String = ""
            If Not IsNothing(dgvStudentParameters.CurrentRow) Then
                ΑΜ = dgvStudentParameters.CurrentRow.Cells("AM").Value
                ' Single quotes in the registration number are doubled so the SQL literal stays
                ' well formed.
                Dim sSql As String = "SELECT [tblSpecialNeedsStudentsID] FROM [tblSpecialNeedsStudents] WHERE AM='" & Replace(ΑΜ, "'", "''") & "'"

                Dim dt1 = CType(RunSqlAccessR(sSql, -10, 0), DataTable)

                If dt1.Rows.Count > 0 Then
                    DiefkolinseisID = dt1.Rows(0)("tblSpecialNeedsStudentsID")
                End If
            End If
            ' -1 means no special-needs row matched; the AM is then passed so the new record can
            ' be tied to the student, while an existing record is opened by its ID alone.
            If DiefkolinseisID = -1 Then 'a new Record
                frmStudentSpecialNeeds.EditRecord(DiefkolinseisID, ΑΜ)
            Else
                frmStudentSpecialNeeds.EditRecord(DiefkolinseisID, "")
            End If
        End If
    End Sub

    Private Sub btnPrintDiefkolinseisRoomCatalog_Click(sender As Object, e As EventArgs) Handles btnPrintDiefkolinseisRoomCatalog.Click
        Dim StartRooms_() As String = Nothing
        Dim StartCountDates_() As Date = Nothing
        Dim StartTimes_() As Date = Nothing
        Dim DgvRow_() As String = Nothing

        GetSelectedRoomsDatesTimes(StartRooms_, StartCountDates_, StartTimes_, DgvRow_, True, False)

        ' Printing runs only when the selection call left StartRooms_ set, so an empty selection
        ' prints nothing.
        If Not IsNothing(StartRooms_) Then
            PrintRoomDateProgramDiefkolinseis()
        End If

    End Sub

    Public Sub PrintRoomDateProgramDiefkolinseis()

        ' These counters are shared with the page handler and must start at the first page and
        ' record before each print job.
        PageNo = 1
        LastRec = 0
        stTeaching_All = ""
        LastRec2 = 0

        Dim printDoc As New System.Drawing.Printing.PrintDocument()
        AddHandler printDoc.PrintPage, AddressOf PrintDocumentRoomDateDiefkolinseis_PrintPage
        ' Also reset at the start of each rendering, so printing from the preview starts again
        ' at the first page and record.
        AddHandler printDoc.BeginPrint, AddressOf ResetReportCounters

        Dim pDialog As New PrintDialog()

        printDoc.DefaultPageSettings.Landscape = True
        Dim pkS As Integer
        ' The first A4 size the printer reports is used; if none is A4, the printer's default size
        ' stays in place.
        For pkS = 0 To printDoc.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If printDoc.DefaultPageSettings.PrinterSettings.PaperSizes(pkS).Kind = Printing.PaperKind.A4 Then
                printDoc.DefaultPageSettings.PaperSize = printDoc.DefaultPageSettings.PrinterSettings.PaperSizes(pkS)
                Exit For
            End If
        Next
        ' PrintDocument margins are in hundredths of an inch, so 54 is about 0.54 in, and the
        ' bottom margin is the widest at 0.8 in.
        printDoc.DefaultPageSettings.Margins.Left = 54
        printDoc.DefaultPageSettings.Margins.Right = 54
        printDoc.DefaultPageSettings.Margins.Top = 50
        printDoc.DefaultPageSettings.Margins.Bottom = 80

        pDialog.Document = printDoc

        Dim dr As DialogResult = pDialog.ShowDialog()

        ' A cancelled print dialog is not an abort: it opens a preview of the same document
        ' instead.
        If dr = System.Windows.Forms.DialogResult.OK Then
            printDoc.Print()
        Else
            Dim prnPreviewDlg As New PrintPreviewDialog
            prnPreviewDlg.Document = printDoc
            prnPreviewDlg.ShowDialog()
            prnPreviewDlg.Dispose()
        End If
        pDialog.Dispose()
        printDoc.Dispose()

    End Sub

End Class
