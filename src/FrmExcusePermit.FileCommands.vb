' Implements the File actions of the excuse-permit form: save, open, new, delete and print, each
' started by a menu item and a toolbar button that call the same private routine. Each routine
' picks its table by checking whether the active grid is the leave grid (tblExcusePermit) or the
' arrivals grid (tblExcusePermit_In). Saving writes one record per student in the grid and ties
' them together with a shared GroupID. A permit that is already saved is never updated in place;
' it is deleted and written again as new records. tblExcusePermitID, GroupID, OpenAsGroup and
' SavePermitDisabled carry the open permit between these routines and LoadExcusePermit.
Imports System.Drawing.Printing

Partial Public Class FrmExcusePermit
    Inherits System.Windows.Forms.Form

    Private Sub SavePermit()
        ' SavePermitDisabled is set when a save starts. Only a load, or this routine just before
        ' it calls itself, clears it, so a second Save after a finished one is refused until the
        ' permit is loaded again.
        If SavePermitDisabled = True Then
            MessageBox.Show("Η λειτουργία της Αποθήκευσης είναι κλειδωμένη. Επιλέξτε Άνοιγμα για να ανοίξετε την άδεια για επεξεργασία.", "Αποθήκευση", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        ' AllowSave has no declared return type, hence the CType. It also strips apostrophes from
        ' the reason text, which is why Reason is inserted below without escaping.
        If CType(AllowSave(), Boolean) = True Then
            SavePermitDisabled = True

            ' A new permit: each grid row becomes its own record, and the first inserted ID
            ' becomes the GroupID of the whole batch.
            If tblExcusePermitID = -1 Then
                For Each Row As DataGridViewRow In dgvStudents_In_Out.Rows
                    Dim StudentID As Integer = CInt(Row.Cells(ch_ID).Value)
                    Dim AM As String = Replace(CStr(Row.Cells(ch_AM).Value), "'", "''")
                    Dim Reason As String = txtReason_In_Out.Text
                    Dim LeaveDateTime As String = dtpLeaveDateTime_Date_In_Out.Value.ToString("yyyy/MM/dd") & " " & dtpLeaveDateTime_Time_In_Out.Value.ToString("HH:mm:ss")
                    ' The return moment joins the leave date with the return picker's time, so the
                    ' return always falls on the leave day. AllowSave has already required the
                    ' return time to be later.
                    Dim ReturnDateTime As String = dtpLeaveDateTime_Date_In_Out.Value.ToString("yyyy/MM/dd") & " " & dtpReturnDateTime.Value.ToString("HH:mm:ss")

                    Dim CurrentDateTime As String = GetDateTimeFromSQLServer.ToString("yyyy/MM/dd HH:mm:ss")

                    Dim sqlQuery As String
                    If dgvStudents_In_Out.Name = dgvStudents.Name Then
                        sqlQuery = "INSERT INTO tblExcusePermit (StudentID, AM, Reason, LeaveDateTime, ReturnDateTime, TeacherName, CurrentDateTime) " &
                                   "VALUES (" & StudentID & ", '" & AM & "', '" & Reason & "', '" & LeaveDateTime & "', '" & ReturnDateTime &
                                          "', '" & Replace(TeacherName, "'", "''") & "', '" & CurrentDateTime & "')"
                    Else
                        ' Justified stores the combo's ID, 1 to 3, in the order LoadExcusePermit
                        ' builds the list.
                        Dim JustifyID As Integer = CType(cbJustify_In.SelectedValue, Integer)
                        sqlQuery = "INSERT INTO tblExcusePermit_In (StudentID, AM, Reason, LeaveDateTime, TeacherName, CurrentDateTime, Contacted, Justified) " &
                                   "VALUES (" & StudentID & ", '" & AM & "', '" & Reason & "', '" & LeaveDateTime &
                                          "', '" & Replace(TeacherName, "'", "''") & "', '" & CurrentDateTime & "', '" & Replace(txtContacted.Text, "'", "''") & "', " & JustifyID & ")"
                    End If

                    ' The UPDATE below uses tblExcusePermitID as the new record's key, so it
                    ' relies on this call leaving the inserted record's ID there.
                    RunSqlAccessR(sqlQuery, tblExcusePermitID, 0)

                    ' Example: three students inserted as IDs 50, 51 and 52 all get GroupID 50.
                    ' The second and third rows set OpenAsGroup, so a later save or delete treats
                    ' the permit as a group.
                    If GroupID = -1 Then
                        GroupID = tblExcusePermitID
                    Else
                        OpenAsGroup = True
                    End If

                    If dgvStudents_In_Out.Name = dgvStudents.Name Then
                        sqlQuery = "UPDATE tblExcusePermit SET GroupID=" & GroupID & " WHERE tblExcusePermitID = " & tblExcusePermitID
                    Else
                        sqlQuery = "UPDATE tblExcusePermit_In SET GroupID=" & GroupID & " WHERE tblExcusePermit_InID = " & tblExcusePermitID
                    End If

                    RunSqlAccessR(sqlQuery, -10, 0)
                Next
            Else
                ' A permit opened as a group is replaced as a whole: every record with its GroupID
                ' is deleted, and the grid is saved again as a new group with new IDs.
                If OpenAsGroup = True Then
                    Dim sqlQuery As String

                    If dgvStudents_In_Out.Name = dgvStudents.Name Then
                        sqlQuery = "DELETE FROM tblExcusePermit WHERE GroupID=" & GroupID
                    Else
                        sqlQuery = "DELETE FROM tblExcusePermit_In WHERE GroupID=" & GroupID
                    End If
                    RunSqlAccessR(sqlQuery, -10, 0)

                    tblExcusePermitID = -1
                    GroupID = -1
                    OpenAsGroup = False
                    ' The lock must be cleared before the recursive call, which would otherwise
                    ' stop at the lock message. The recursive call shows the result message, so
                    ' this call exits without one.
                    SavePermitDisabled = False
                    SavePermit()
                    Exit Sub
                Else
                    ' A single permit: the body runs at most once because it ends with Exit Sub.
                    ' The recursive save is what iterates the grid rows.
                    For Each Row As DataGridViewRow In dgvStudents_In_Out.Rows
                        Dim sqlQuery As String

                        If dgvStudents_In_Out.Name = dgvStudents.Name Then
                            sqlQuery = "SELECT GroupID FROM tblExcusePermit WHERE tblExcusePermitID = " & tblExcusePermitID
                        Else
                            sqlQuery = "SELECT GroupID FROM tblExcusePermit_In WHERE tblExcusePermit_InID = " & tblExcusePermitID
                        End If

                        Dim dt0 As DataTable = CType(RunSqlAccessR(sqlQuery, -10, 0), DataTable)
                        ' If no record matches, Rows(0) throws here.
                        GroupID = dt0.Rows(0).Item("GroupID")


                        'DELETE

                        If GroupID = tblExcusePermitID Then
                            ' If the record being replaced heads its group (its GroupID equals its
                            ' own ID), another member is promoted first. Example: group 50 has
                            ' records 50, 51 and 52, and 50 is edited alone. Record 51 is found,
                            ' all three get GroupID 51, then 50 is deleted, leaving 51 and 52
                            ' grouped.
                            If dgvStudents_In_Out.Name = dgvStudents.Name Then
                                sqlQuery = "SELECT TOP 1 tblExcusePermitID FROM tblExcusePermit WHERE GroupID = " & GroupID & " AND tblExcusePermitID <> " & GroupID
                            Else
                                sqlQuery = "SELECT TOP 1 tblExcusePermit_InID FROM tblExcusePermit_In WHERE GroupID = " & GroupID & " AND tblExcusePermit_InID <> " & GroupID
                            End If

                            dt0 = CType(RunSqlAccessR(sqlQuery, -10, 0), DataTable)
                            If dt0.Rows.Count > 0 Then
                                Dim i As Object = dt0.Rows(0).Item(0)
                                If dgvStudents_In_Out.Name = dgvStudents.Name Then
                                    sqlQuery = "UPDATE tblExcusePermit SET GroupID=" & i & " WHERE GroupID = " & GroupID
                                Else
                                    sqlQuery = "UPDATE tblExcusePermit_In SET GroupID=" & i & " WHERE GroupID = " & GroupID
                                End If
                                RunSqlAccessR(sqlQuery, -10, 0)
                            End If
                        End If


                        'Second delete STUDENT
                        If dgvStudents_In_Out.Name = dgvStudents.Name Then
                            sqlQuery = "DELETE FROM tblExcusePermit WHERE tblExcusePermitID=" & tblExcusePermitID
                        Else
                            sqlQuery = "DELETE FROM tblExcusePermit_In WHERE tblExcusePermit_InID=" & tblExcusePermitID
                        End If
                        ' The grid's students are then written by the recursive save as a new
                        ' group, separate from the old one.
                        RunSqlAccessR(sqlQuery, -10, 0)

                        tblExcusePermitID = -1
                        GroupID = -1
                        OpenAsGroup = False
                        SavePermitDisabled = False
                        SavePermit()
                        Exit Sub
                    Next
                End If
            End If

            ClearSetIsDirty()
            MessageBox.Show("Η Αποθήκευση ολοκληρώθηκε με επιτυχία.", "Αποθήκευση", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Else
            MessageBox.Show("Δεν υπάρχουν αρκετές πληροφορίες για να προχωρήσει η αποθήκευση.", "Η αποθήκευση ακυρώθηκε", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If
    End Sub

    Function AllowSave()
        Dim rVal As Boolean = True

        If IsNothing(dgvStudents) = True Then
            rVal = False
        End If

        ' This rewrites the textbox itself, so the apostrophes are gone even when saving is
        ' refused.
        txtReason_In_Out.Text = Replace(txtReason_In_Out.Text, "'", "")
        If txtReason_In_Out.Text = "" Then
            rVal = False
        End If

        If CDate(dtpLeaveDateTime_Date_In_Out.Value.ToString("yyyy/MM/dd")) < CDate(GetDateTimeFromSQLServer.ToString("yyyy/MM/dd")) Then
        End If

        If dgvStudents_In_Out.Name = dgvStudents.Name Then
            ' Only the time of day is compared. Leave 13:35 with return 13:35 is refused, and so
            ' is any return earlier in the day than the leave, whatever the dates.
            If dtpLeaveDateTime_Time_In_Out.Value.TimeOfDay >= dtpReturnDateTime.Value.TimeOfDay Then
                rVal = False
            End If
        End If

        Return rVal
    End Function

    Private Sub MnuFile_Open_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFile_Open.Click
        OpenPermit()
    End Sub

    Private Sub TsbOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbOpen.Click
        OpenPermit()
    End Sub

    Private Sub OpenPermit()
        Me.Cursor = Cursors.WaitCursor
        Dim openForm = New frmExcusePermit_Open

        If dgvStudents_In_Out.Name = dgvStudents.Name Then
            openForm._OutPermit = True
        Else
            openForm._OutPermit = False
        End If

        openForm.ShowDialog()
        If Not openForm.tblExcusePermitID = -1 Then
            ' Loading with -1 first empties the grid and resets the fields and GroupID. The load
            ' for a saved ID does not remove grid rows, so without this step the previous permit's
            ' students would stay.
            tblExcusePermitID = -1
            LoadExcusePermit()

            tblExcusePermitID = openForm.tblExcusePermitID
            ' OpenAsGroup from the dialog decides whether later saves and deletes act on the whole
            ' group or on the single record.
            OpenAsGroup = openForm.OpenAsGroup
            LoadExcusePermit()
        End If
        openForm.Dispose()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MnuFile_New_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFile_New.Click
        NewPermit()
    End Sub

    Private Sub TsbNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbNew.Click
        NewPermit()
    End Sub

    Private Sub NewPermit()
        tblExcusePermitID = -1
        LoadExcusePermit()
    End Sub

    Private Sub MnuFile_Delete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFile_Delete.Click
        DeletePermit()
    End Sub

    Private Sub TsbDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbDelete.Click
        DeletePermit()
    End Sub

    Private Sub DeletePermit()
        If tblExcusePermitID = -1 Then
            MessageBox.Show("Η εγγραφή δεν είναι αποθηκευμένη και δεν μπορεί να διαγραφεί.", "Ακύρωση Διαγραφής", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        ' This field is Nothing when neither tab page was visible at start, because
        ' LoadStartScreen then assigns nothing.
        If IsNothing(tvStudents_In_Out) = True Then Exit Sub

        Dim sqlQuery As String
        If Not dgvStudents_In_Out.Name = dgvStudents.Name Then
            ' A group delete removes every record that shares GroupID. Otherwise only the open
            ' record is removed.
            If OpenAsGroup = True Then
                sqlQuery = "DELETE FROM tblExcusePermit_In WHERE GroupID=" & GroupID
            Else
                sqlQuery = "DELETE FROM tblExcusePermit_In WHERE tblExcusePermit_InID=" & tblExcusePermitID
            End If
        Else
            If OpenAsGroup = True Then
                sqlQuery = "DELETE FROM tblExcusePermit WHERE GroupID=" & GroupID
            Else
                sqlQuery = "DELETE FROM tblExcusePermit WHERE tblExcusePermitID=" & tblExcusePermitID
            End If
        End If

        RunSqlAccessR(sqlQuery, -10, 0)

        ' This leaves a blank new permit, so the deleted ID is no longer held.
        NewPermit()
        MessageBox.Show("Η Διαγραφή ολοκληρώθηκε με επιτυχία.", "Διαγραφή", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
    End Sub

    Private Sub MnuFile_Print_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFile_Print.Click
        If dgvStudents_In_Out.Name = dgvStudents.Name Then
            PrintPermit()
        Else
            PrintPermit_In()
        End If
    End Sub

    Private Sub TsbPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbPrint.Click
        If dgvStudents_In_Out.Name = dgvStudents.Name Then
            PrintPermit()
        Else
            PrintPermit_In()
        End If
    End Sub

    Private Sub PrintPermit()
        ' Both a saved ID and no unsaved edits are required. Not applies to the whole comparison
        ' before And.
        If Not tblExcusePermitID = -1 And is_Dirty = False Then
            PrintPermitPrint()
        Else
            MessageBox.Show("Η εγγραφή δεν είναι αποθηκευμένη και δεν μπορεί να εκτυπωθεί.", "Ακύρωση Εκτύπωσης", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End If
    End Sub

    Private Sub PrintPermitPrint()
        PageNo = 1
        LastRec = 0
        Dim pDoc = New PrintDocument()

        AddHandler pDoc.PrintPage, AddressOf PrintDocument2_PrintPage
        ' BeginPrint fires at the start of each print run, and a preview and a print started from
        ' it are separate runs, so the counters restart each time.
        AddHandler pDoc.BeginPrint, Sub(s As Object, ev As PrintEventArgs)
                                        PageNo = 1
                                        LastRec = 0
                                    End Sub

        Dim PrintDialog1 = New PrintDialog()

        pDoc.DefaultPageSettings.Landscape = False

        Dim result As DialogResult

        ' This picks the first A4 size the printer offers. If it offers none, its default paper
        ' stays.
        For iCounter As Integer = 0 To pDoc.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If pDoc.DefaultPageSettings.PrinterSettings.PaperSizes(iCounter).Kind = PaperKind.A4 Then
                pDoc.DefaultPageSettings.PaperSize = pDoc.DefaultPageSettings.PrinterSettings.PaperSizes(iCounter)
                Exit For
            End If
        Next

        ' Margins are in hundredths of an inch, so 50 is half an inch on each side.
        pDoc.DefaultPageSettings.Margins.Left = 50
        pDoc.DefaultPageSettings.Margins.Right = 50
        pDoc.DefaultPageSettings.Margins.Top = 50
        pDoc.DefaultPageSettings.Margins.Bottom = 50

        PrintDialog1.Document = pDoc
        result = PrintDialog1.ShowDialog()

        If result = DialogResult.OK Then
            ' The dialog may have switched printers, so A4 is looked up again in that printer's
            ' list.
            For iCounter As Integer = 0 To pDoc.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1

                If pDoc.DefaultPageSettings.PrinterSettings.PaperSizes(iCounter).Kind = PaperKind.A4 Then
                    pDoc.DefaultPageSettings.PaperSize = pDoc.DefaultPageSettings.PrinterSettings.PaperSizes(iCounter)
                    Exit For
                End If

            Next
            pDoc.Print()
        Else
            ' Cancelling the dialog does not abandon printing; it opens a preview of the same
            ' document instead.
            Dim PrintPreviewDialog1 = New PrintPreviewDialog() With
        {
            .Document = pDoc
        }
            PrintPreviewDialog1.ShowDialog()
        End If
    End Sub

End Class
