' Handles the registration form's student card printing and the menu item that opens the
' exclusions dialog. A print request goes through FilePrint to PrintStudentCard, which requires
' the current student to be saved or reloaded first and then calls PrintNewCard or PrintCard.
' PrintCard builds a portrait A4 document and resets the shared PageNo and LastRec counters that
' the page handler reads. It then either prints the document or previews it.
Imports System.Drawing.Printing


Partial Public Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

#Region "Excuse"

    Private Sub MnuSettings_Exclude_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSettings_Exclude.Click
        ' The wait cursor stays on while the modal dialog is open and is restored only after the
        ' dialog has been disposed.
        Me.Cursor = Cursors.WaitCursor
        Dim FRM As New frmRegistration_Exclude
        FRM.ShowDialog()
        FRM.Dispose()
        Me.Cursor = Cursors.Default
    End Sub
#End Region

#Region "FilePrint"

    Private Sub FilePrint(ByVal NewCard As Boolean, ByVal PageToPrint As Integer)
        PrintStudentCard(NewCard, PageToPrint)
    End Sub

    Private Sub PrintStudentCard(ByVal NewCard As Boolean, ByVal PageToPrint As Integer)

        ' A student that was never saved has _StudentID -1, so it counts as unsaved even when
        ' there are no pending edits.
        If is_Dirty Or _StudentID = -1 Then   'If changes have been made, before you print you have to save

            Dim result As New DialogResult

            result = MessageBox.Show("Υπάρχουν αλλαγές που δεν έχουν αποθηκευτεί." & vbCrLf & _
                "Θέλετε να αποθηκεύσετε τις αλλαγές;", _
                "Αποθήκευση αλλαγών", _
                 MessageBoxButtons.YesNoCancel, _
                MessageBoxIcon.Exclamation, _
                MessageBoxDefaultButton.Button1)

            If result = DialogResult.Yes Then
                ' If validation fails, nothing is saved or printed, and control falls through to
                ' the cursor reset at the end.
                If ValidateDataBeforeSaving() Then
                    'ValidateDataBeforeSaving() takes care of showing to the user what is problematic
                    SaveChanges()
                    ' Calling itself again repeats the unsaved-changes check after the save, so
                    ' actual printing only happens in the Else branch.
                    PrintStudentCard(NewCard, PageToPrint)
                    Return
                End If
            ElseIf result = DialogResult.Cancel Then
                MessageBox.Show("Η αποθήκευση ακυρώθηκε." & _
                   "Η εκτύπωση δεν μπορεί να προχωρήσει", _
                   "Ακύρωση Αποθήκευσης", _
                    MessageBoxButtons.OK, _
                   MessageBoxIcon.Information, _
                  MessageBoxDefaultButton.Button1)

                Me.Cursor = Cursors.Default
                Return
            ElseIf result = DialogResult.No Then
                Me.ClearSetIsDirty()
                ' The real id is kept so the student can be reloaded from storage after the -1
                ' load, discarding the unsaved edits.
                Dim ID = _StudentID
                _StudentID = -1 'This is a fake _StudentID. It helps the ValueChange event, which will come, to recognise that the  
                'new value is different thus start  the Change Values and do the job. 
                LoadStudent()
                _StudentID = ID
                LoadStudent()
                ' After the reload, the method tries again so the check runs on the restored
                ' state.
                PrintStudentCard(NewCard, PageToPrint)
                Return
            End If
        Else
            Me.Cursor = Cursors.WaitCursor
            If NewCard = True Then
                PrintNewCard(PageToPrint)
            Else
                PrintCard()
            End If
        End If
        Me.Cursor = Cursors.Default

    End Sub

    Public Sub PrintCard()
        ' PageNo and LastRec are reset here so that the first rendering starts at page 1 and the
        ' first record.
        PageNo = 1
        LastRec = 0
        Dim PD As New PrintDocument
        AddHandler PD.PrintPage, AddressOf PrintDocument2_PrintPage
        ' Also reset at the start of each rendering, so printing from the preview starts again at
        ' page 1.
        AddHandler PD.BeginPrint, Sub(s, ev)
                                      PageNo = 1
                                      LastRec = 0
                                  End Sub
        Dim PrDial As New PrintDialog

        PD.DefaultPageSettings.Landscape = False
        Dim PrDialresult As DialogResult
        'paper size
        For i As Integer = 0 To PD.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            ' The first A4 entry in the printer's list is used; if the printer lists no A4 size,
            ' its default paper size stays.
            If PD.DefaultPageSettings.PrinterSettings.PaperSizes.Item(i).Kind = PaperKind.A4 Then
                PD.DefaultPageSettings.PaperSize = PD.DefaultPageSettings.PrinterSettings.PaperSizes.Item(i)
                If PD.DefaultPageSettings.PrinterSettings.CanDuplex = True Then
                    PD.DefaultPageSettings.PrinterSettings.Duplex = Duplex.Vertical 'Τυπωση και στις δυο μεριες 
                End If
                Exit For
            End If
        Next

        'margins 
        PD.DefaultPageSettings.Margins.Left = 50
        ' Margins are in hundredths of an inch, so 50 gives half an inch on every side.
        PD.DefaultPageSettings.Margins.Right = 50
        PD.DefaultPageSettings.Margins.Top = 50
        PD.DefaultPageSettings.Margins.Bottom = 50
        'PRINT
        PrDial.Document = PD
        PrDialresult = PrDial.ShowDialog()
        If PrDialresult = Windows.Forms.DialogResult.OK Then
            ' The user may pick another printer in the dialog, so A4 and duplex are looked up
            ' again in that printer's paper list.
            For i As Integer = 0 To PD.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
                If PD.DefaultPageSettings.PrinterSettings.PaperSizes.Item(i).Kind = PaperKind.A4 Then
                    PD.DefaultPageSettings.PaperSize = PD.DefaultPageSettings.PrinterSettings.PaperSizes.Item(i)
                    If PD.DefaultPageSettings.PrinterSettings.CanDuplex = True Then
                        PD.DefaultPageSettings.PrinterSettings.Duplex = Duplex.Vertical  'Τυπωση και στις δυο μεριες 
                    End If
                    Exit For
                End If
            Next
            PD.Print()
        Else
            ' Any result other than OK, including cancelling, opens a preview instead; its
            ' rendering resets the counters through BeginPrint.
            Dim PrintPreviewDialog1 As New PrintPreviewDialog()
            PrintPreviewDialog1.Document = PD
            PrintPreviewDialog1.ShowDialog()
            PrintPreviewDialog1.Dispose()
        End If
        PrDial.Dispose()
        PD.Dispose()
    End Sub

#End Region


End Class
