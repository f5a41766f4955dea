' Fills the absent-student form's class/co-teaching and subject labels for one period, based on
' whether the Absence_ table has rows for this teacher, the picked date and that period. If it
' does, the labels are copied from the grid row that raised the event; if not, the user is told to
' pick a class and AutoSelect is set.
Imports Melvirel.MyModule

Partial Public Class FrmAbsence
    Inherits System.Windows.Forms.Form

    Private Sub TeacherHasNoLesson(ByVal oForm As frmSelectAbsentStudents, ByVal stPeriod As Integer, ByVal sender As Object)
        'Δεν υπάρχουν απουσίες για την επιλεγμένη ημερομηνία,άρα προχωραμε στην επιλογη των απουσιαζόντων μαθητών
        RemoveHandler oForm.lnk_lblTmhmaSyndidaskalia.TextChanged, AddressOf oForm.Lnk_lblTmhmaSyndidaskalia_TextChanged
        Dim strmyDate As String
        strmyDate = DateTimePicker1.Value.ToString("yyyy/MM/dd")
        Dim periodAbsences As New DataTable, strSynd As String, strSubject As String
        ' Doubling single quotes keeps a name such as O'Neil (becomes O''Neil) from breaking the
        ' filter.
        Dim fExpr As String = "Teacher = '" & Replace(TeacherName, "'", "''") & "' And AbDate = '" & strmyDate & "' And Period = " & stPeriod & "" '-because the next day's data are not empty
        Dim ExtractRow() As DataRow = Absence_.Select(fExpr)
        ' CopyToDataTable throws on an empty row array, hence the count check.
        If ExtractRow.Count > 0 Then
            periodAbsences = ExtractRow.CopyToDataTable
        End If
        If periodAbsences.Rows.Count > 0 Then
            ' sender is late-bound and needs a CurrentRow with TmSynd and Subject cells.
            strSynd = CStr(sender.CurrentRow.Cells("TmSynd").Value)
            strSubject = CStr(sender.CurrentRow.Cells("Subject").Value)
            oForm.lnk_lblTmhmaSyndidaskalia.Text = strSynd
            oForm.lblSubject.Text = strSubject
        Else
            MsgBox("Με βάση το πρόγραμμα σας δεν έχετε μάθημα τη συγκεκριμένη περίοδο. Παρακαλώ επιλέξτε Τμήμα/Συνδιδασκαλία", MsgBoxStyle.Information, "Δεν έχετε μάθημα")
            oForm.lnk_lblTmhmaSyndidaskalia.Text = "Επιλέξτε Τμήμα/Συνδιδασκαλία"
            oForm.lblSubject.Text = ""
            AutoSelect = True
        End If
        AddHandler oForm.lnk_lblTmhmaSyndidaskalia.TextChanged, AddressOf oForm.Lnk_lblTmhmaSyndidaskalia_TextChanged
    End Sub

End Class
