Imports System.Security.Permissions
Imports System.Windows.Forms.DataVisualization.Charting


Partial Public Class FrmAbsence
    Inherits System.Windows.Forms.Form

    Public Sub PrintAbsence()
        'Μεταβλητή για την εκτύπωση
        StartPeriod = 1

        'Δημιουργία ενός αντικειμένου Printdocument
        Dim myprint As New Drawing.printing.printdocument

        'Προσθήκη του event PrintPage
        AddHandler myprint.PrintPage, AddressOf PrintDocument2_PrintPage
        ' Printing from the preview starts again from the first period.
        AddHandler myprint.BeginPrint, Sub() StartPeriod = 1

        'Δημιουργία ενός αντικειμένου PrintDialog
        Dim myDialog As New PrintDialog

        'Δήλωση ενός αντικειμένου Dialogresult
        Dim mydialogresult As DialogResult

        'Κτίσιμο PrintDialog
        'Επιλογή μεγέθους χαρτιού
        For i = 0 To myprint.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            ' If the printer lists no A4 size, its default paper size stays.
            If myprint.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = Drawing.Printing.PaperKind.A4 Then
                myprint.DefaultPageSettings.PaperSize = myprint.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                Exit For
            End If
        Next

        'Ορισμός περιθωρίων
        myprint.DefaultPageSettings.Margins.Left = 54
        myprint.DefaultPageSettings.Margins.Right = 54
        myprint.DefaultPageSettings.Margins.Top = 50
        myprint.DefaultPageSettings.Margins.Bottom = 50

        'Σύνδεση του διαλόγου με το έγγραφο
        myDialog.Document = myprint

        'Εμφάνιση του διαλόγου
        mydialogresult = myDialog.ShowDialog

        'Εκτύπωση του εγγράφου
        If mydialogresult = Windows.Forms.DialogResult.OK Then
            myprint.Print()
        Else
            ' A cancelled dialog previews the same document, drawn by the same PrintPage handler.
            Dim PreviewDialog As PrintPreviewDialog
            PreviewDialog = New PrintPreviewDialog()
            PreviewDialog.Document = myprint
            PreviewDialog.ShowDialog()
            PreviewDialog.Dispose()
        End If
        myDialog.Dispose()
        myprint.Dispose()

    End Sub

    Private Sub FrmAbsence_ResizeEnd(sender As System.Object, e As System.EventArgs) Handles Me.ResizeEnd
        'Θέτει τις συντεταγμένες του κάθε control
        SetControlsPositionAndSize(Controls("Datagridview1"), Nothing)

        ' The instruction picture and label appear only when the form is wider than 1100 pixels.
        Dim blnVisible As Boolean = Me.Width > 1100

        pbInstruction.Visible = blnVisible
        lblInstruction.Visible = blnVisible

    End Sub

    Private Sub LinkLabel111_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        If DataGridView1.Rows.Count > 0 Then
            ' Only the first row's AM is compared with AM_Kanenas; when they are equal, no SMS
            ' form opens.
            If DataGridView1.Rows(0).Cells("AM").Value <> AM_Kanenas Then

                Dim strSMS As String = ""
                strSMS += "Ύλη και κατοικον εργασία για τις: "
                strSMS += DateTimePicker1.Value.ToString("dd/MM") & " "
                strSMS += TextBox1.Text

                'Εμφάνιση της λίστας με τα τηλέφωνα για αποστολή του SMS
                Dim frmSMS As New frmSMS

                frmSMS.txtSMS.Text = strSMS

                'Κέλυσμα της λίστας με τα κινητά τηλέφωνα
                frmSMS.TreeViewFill()

                'A)Παίρνει από το DataGridView το κάθε AM
                'B)Το ψάχνει στη λίστα με τους αριθμούς των κινητών
                Dim AM_Students As String()
                For Each DataGridViewRow As DataGridViewRow In DataGridView1.Rows
                    ' Rows.Count > 0 is already checked, so the array is always created before the
                    ' loop below reads it.
                    If IsNothing(AM_Students) Then
                        ReDim AM_Students(0)
                    Else
                        ReDim Preserve AM_Students(UBound(AM_Students) + 1)
                    End If

                    AM_Students(UBound(AM_Students)) = DataGridViewRow.Cells("AM").Value & " " &
                        DataGridViewRow.Cells("Επίθετο").Value & " " & DataGridViewRow.Cells("Όνομα").Value
                Next

                'Καταγράφει πόσους μαθητές δεν τους ξέραει ο Συνοδός
                Dim StudentsFoundInTheNodes As Integer = 0

                For Each studentAM_Name In AM_Students
                    'Αναζητά το κάθε Κατηγόρημα
                    If CheckNode(frmSMS.tvContacts.Nodes, studentAM_Name) = False Then
                        'Ή άλλιος ο Συνοδός δεν ξέρει τα τηλέφωνα όλων των μαθητών (πρόβλημα συγχρονισμού)
                        StudentsFoundInTheNodes += 1
                    End If
                Next

                'Όταν ο Συνοδός δεν ξέρει ούτε έναν αριθμό κινητού
                If StudentsFoundInTheNodes = DataGridView1.Rows.Count Then
                    MsgBox("Δεν υπάρχει κανένα καταχωρημένο τηλέφωνο για τους μαθητές." & "Η αποστολή του μηνύματος δεν μπορεί να συνεχίσει.",
                           MsgBoxStyle.Information, "Δεν υπάρχει τηλέφωνο για κάποιους μαθητές.")
                    ' The form is never shown on this path, so it is disposed here before leaving.
                    frmSMS.Dispose()

                    Exit Sub
                ElseIf StudentsFoundInTheNodes > 0 Then
                    'Όταν δεν υπάρχει κινητό τηλέφωνο για κάποιους μαθητές
                    MsgBox("Δεν υπάρχει καταχωρημένο τηλέφωνο για κάποιο/κάποιους μαθητές.",
                           MsgBoxStyle.Information, "Δεν υπάρχει τηλέφωνο για κάποιους μαθητές.")
                End If

                ' The form still opens when some phones are missing; those students simply stay
                ' unticked.
                frmSMS.ShowDialog()
                frmSMS.Dispose()
            End If
        End If
    End Sub

    Private Function CheckNode(ByRef nodes As TreeNodeCollection, ByVal NodeToCheckText As String, Optional FoundNode As Boolean = False) As Boolean

        For Each nod As TreeNode In nodes
            ' Only leaf nodes below the top level can match, and the text must equal "AM Surname
            ' Name" exactly, with single spaces.
            If nod.Text = NodeToCheckText AndAlso nod.Level > 0 AndAlso nod.Nodes.Count = 0 Then
                nod.Checked = True
                nod.EnsureVisible()

                FoundNode = True
            End If

            ' The search goes on after a match, so every matching leaf gets ticked; FoundNode is
            ' passed down, so once True it stays True.
            If CheckNode(nod.Nodes, NodeToCheckText, FoundNode) Then
                FoundNode = True
            End If
        Next

        Return FoundNode
    End Function
End Class
