' Supports follow-up of punishments on the offence form. It measures how much text fits a printed
' box, blocks the single-quote key, and opens the punishment history and assignment dialogs. It
' also runs the punish step once when the form is first shown. The assignment link first calls
' IsStudentPunished, which loads the stored punishment text for the offence and passes it to
' TotalSuspensionPeriods. Only a positive total opens the assignment dialog, and both dialogs run
' modally and are disposed as soon as they close.
Imports System.Drawing.Printing

Partial Public Class Frmoffense
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns how many characters of Text fit a Width by Height box. The ByRef LinesFilled
    ''' receives the number of lines they occupy.
    ''' </summary>
    Public Function GetTextThatFitsLength(ByVal e As PrintPageEventArgs, ByVal Text As String, ByVal Width As Integer, ByVal Height As Integer, ByVal Font As Font, Optional ByRef LinesFilled As Integer = 0) As Integer
        Dim sizef As New System.Drawing.SizeF(Width, Height)
        Dim format As New StringFormat(StringFormat.GenericTypographic)
        ' Trailing spaces are counted, so a cut that ends on spaces still reports every character
        ' it uses.
        format.FormatFlags = format.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces
        format.Trimming = StringTrimming.Word
        Try
            ' A failure to set the rendering hint is ignored so that measuring still goes ahead.
            e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
        Catch

        End Try
        Dim CharFit As Integer
        e.Graphics.MeasureString(Text, Font, sizef, format, CharFit, LinesFilled)
        Return CharFit
    End Function

    Private Sub Txt_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
        ' Backspace (code 8) is always let through.
        If Asc(e.KeyChar) <> 8 Then
            Const forbidChar As String = "'"
            If forbidChar.Contains(e.KeyChar.ToString().ToLower()) Then
                MsgBox("Ο χαρακτήρας " & e.KeyChar & " δεν επιτρέπεται να χρησιμοποιηθεί", MsgBoxStyle.Critical, "Μή επιτρεπτός χαρακτήρας")
                ' Blanking the character and marking the event handled keeps the quote out of the
                ' text box.
                e.KeyChar = Chr(0)
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub CmdPun_PunishmentHistory_Click(sender As Object, e As System.EventArgs) Handles cmdPun_PunishmentHistory.Click
        ' The check compares Form.Name exactly against this string.
        If IsFormOpen("frmViewStudentPunishments") Then
            MsgBox("Το παράθυρο με το ιστορικό των τιμωριών είναι ήδη ανοικτό." & vbCrLf & "Παρακαλώ κλείστε το παράθυρο με την καταγγελία για να το ενεργοποιήσετε.", MsgBoxStyle.OkOnly, "Παράθυρο ήδη ανοικτό")
            Exit Sub
        End If
        ' The selected student value and a privilege flag (UserPrivilages <= 3) are passed to the
        ' dialog's constructor.
        Dim frmPunishments As New FrmViewStudentPunishments(cbPun_Students.SelectedValue, UserPrivilages <= 3)
        frmPunishments.ShowDialog()
        frmPunishments.Dispose()
    End Sub

    Function IsFormOpen(ByVal frm As String) As Boolean
        For Each fm As Form In Application.OpenForms
            If fm.Name = frm Then Return True
        Next
        Return False
    End Function

    Private Sub DgvStudents_MouseEnter(sender As Object, e As System.EventArgs) Handles dgvStudents.MouseEnter

    End Sub

    Private Function IsStudentPunished()
        Dim st As Integer = CInt(cbPun_Students.SelectedValue)
        Dim Punishment As String
        ' A SelectedValue of 0 leaves the student out of the filter, so the first row of any
        ' student on this offence decides the result.
        Dim Sql As String = If(st = 0, "SELECT ofPun_Punishment FROM tblOffences_Students WHERE of_st_OffenceID=" & OffenceID, "SELECT ofPun_Punishment FROM tblOffences_Students WHERE ofStudentID=" & st & " AND of_st_OffenceID=" & OffenceID)
        Dim dt As DataTable = RunSqlAccessR(Sql, -10, 0)
        If dt.Rows.Count > 0 Then
            Punishment = dt.Rows(0)("ofPun_Punishment")
            ' An empty punishment text in the first row, or one with no suspension periods, returns False.
            If Punishment = "" Then Return False
            Dim SuspensionPeriodTotal As Integer = TotalSuspensionPeriods(Punishment)
            Return SuspensionPeriodTotal > 0
        End If
        Return False
    End Function

    Private Function TotalSuspensionPeriods(ByVal stPoini As String)
        Dim PunishmentDays As Integer = 0
        ' The text is a ';'-separated list, and each entry is expected to start with a count
        ' followed by a space.
        Dim FullPunishments() As String = Split(stPoini, ";")
        For Each ClassPunishment As String In FullPunishments
            If (ClassPunishment.Contains("μέρα αποβολή") Or ClassPunishment.Contains("μέρες αποβολή")) Then
                Try
                    Dim pos As Integer = InStr(ClassPunishment, " ")
                    ' Left keeps the trailing space, for example "2 ", which VB still converts to
                    ' 2. A non-numeric first word is silently skipped in this block only.
                    Dim PunishmentCount As Integer = Strings.Left(ClassPunishment, pos)
                    ' One day counts as 7 periods, so "2 μέρες αποβολή" adds 14.
                    PunishmentDays += PunishmentCount * 7
                Catch ex As Exception

                End Try
            End If


            ' These phrases also contain the day phrase above, so "2 μέρες αποβολή με αναστολή"
            ' adds 14 and then subtracts 14, netting 0.
            If (ClassPunishment.Contains("μέρα αποβολή με αναστολή") Or ClassPunishment.Contains("μέρες αποβολή με αναστολή")) Then
                Dim pos As Integer = InStr(ClassPunishment, " ")
                Dim PunishmentCount As Integer = Strings.Left(ClassPunishment, pos)
                PunishmentDays -= PunishmentCount * 7
            End If


            If (ClassPunishment.Contains("περίοδος αποβολή") Or ClassPunishment.Contains("περίοδοι αποβολή")) Then
                Dim pos As Integer = InStr(ClassPunishment, " ")
                ' Unlike the first block, a non-numeric first word here raises a conversion
                ' exception to the caller.
                Dim PunishmentCount As Integer = Strings.Left(ClassPunishment, pos)
                PunishmentDays += PunishmentCount
            End If


            ' As with days, a suspended entry such as "3 περίοδοι αποβολή με αναστολή" adds 3 in
            ' the block above and subtracts 3 here.
            If (ClassPunishment.Contains("περίοδος αποβολή με αναστολή") Or ClassPunishment.Contains("περίοδοι αποβολή με αναστολή")) Then
                Dim pos As Integer = InStr(ClassPunishment, " ")
                Dim PunishmentCount As Integer = Strings.Left(ClassPunishment, pos)
                PunishmentDays -= PunishmentCount
            End If
        Next
        Return PunishmentDays
    End Function

    Private Sub LlblOffence_Assign_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llblOffence_Assign.LinkClicked
        If IsStudentPunished() Then
            Me.Cursor = Cursors.WaitCursor
            Dim st As Integer = CInt(cbPun_Students.SelectedValue)
            ' With no student chosen, the student is looked up by the AM cell of the grid's
            ' current row. Quotes are doubled so the value stays inside the SQL literal.
            If st = 0 Then
                'Find student ID by AM cell value
                If Not IsNothing(dgvStudents.CurrentRow) Then
                    Dim AM As String = dgvStudents.CurrentRow.Cells("ΑΜ").Value
                    Dim Sql As String = "SELECT [StudentID] FROM [Students] WHERE AM='" & Replace(AM, "'", "''") & "'"
                    Dim dt As DataTable = RunSqlAccessR(Sql, -10, 0)
                    If dt.Rows.Count > 0 Then
                        st = CInt(dt.Rows(0)("StudentID"))
                    End If
                End If
            End If
            If st = 0 Then
                ' As a last resort, the value of the entry at index 1 is read and index 0 is
                ' restored. This needs at least two entries in the combo.
                cbPun_Students.SelectedIndex = 1
                st = cbPun_Students.SelectedValue
                cbPun_Students.SelectedIndex = 0
            End If
            Dim frmAssign As New frmOffence_Assign(st, OffenceID, UserPrivilages <= 3)
            frmAssign.ShowDialog()
            frmAssign.Dispose()
            Me.Cursor = Cursors.Default
        Else
            MessageBox.Show("Δεν έχει επιβληθεί ποινή στον μαθητή/τριά ή για την ποινή που επιβλήθηκε δεν χρειάζεται άλλη ενέργεια", "Ποινή", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End If
    End Sub

    Private Sub Frmoffense_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        ' Clearing auto makes the punish step run only on the first Shown event. The form is then
        ' marked dirty.
        If auto Then
            Call CmdPunishClick()
            auto = False
            is_Dirty = True
        End If
    End Sub

    Private Sub DtPun_ContactAll_ValueChanged(sender As Object, e As System.EventArgs) Handles dtPun_ContactTime.ValueChanged, dtPun_ContactDate.ValueChanged, cbPun_ContactMeans.TextChanged
        ' AllowSetDirty is cleared before UpdateContactParents runs. The same steps follow a
        ' change to the contact date, time or means.
        AllowSetDirty = False
        UpdateContactParents()
    End Sub
End Class
