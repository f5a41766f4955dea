Imports System.Data.OleDb

Partial Public Class FrmAbsence
    Inherits System.Windows.Forms.Form

    Private Sub DataGridView1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellClick, DataGridView2.CellClick, DataGridView3.CellClick, DataGridView4.CellClick, DataGridView5.CellClick, DataGridView6.CellClick, DataGridView7.CellClick, DataGridView8.CellClick
        Cursor = Cursors.WaitCursor
        SetControlsPositionAndSize(sender, Nothing)
        If e.ColumnIndex = sender.Columns("AM").Index Then
            Dim dSelectedAbsents As New Dictionary(Of Long, Integer)
            Dim dSelectedUniform As New Dictionary(Of Long, Boolean)
            Dim cSelectedDisturb As New Dictionary(Of Long, Boolean)
            Dim dAdixnhCollection As New Dictionary(Of Long, Boolean)
            Dim dSelectedActivity As New Dictionary(Of Long, Boolean)

            For Each ROW As DataGridViewRow In sender.Rows
                If ROW.Cells("AM").Value <> AM_Kanenas Then
                    If ROW.Cells("Καθυστέρηση").Value.ToString.Length > 0 AndAlso Val(ROW.Cells("Καθυστέρηση").Value) > 0 Then
                        If Not dSelectedAbsents.ContainsKey(ROW.Cells("AM").Value) Then dSelectedAbsents.Add(ROW.Cells("AM").Value, Val(ROW.Cells("Καθυστέρηση").Value))
                    End If
                    If Not dAdixnhCollection.ContainsKey(ROW.Cells("AM").Value) Then dAdixnhCollection.Add(ROW.Cells("AM").Value, ROW.Cells("Άδ. Εξ.").Value)
                    If ROW.Cells("Στολή").Value Then
                        If Not dSelectedUniform.ContainsKey(ROW.Cells("AM").Value) Then dSelectedUniform.Add(ROW.Cells("AM").Value, ROW.Cells("Στολή").Value)
                    End If
                    If ROW.Cells("Ενόχληση").Value Then
                        If Not cSelectedDisturb.ContainsKey(ROW.Cells("AM").Value) Then cSelectedDisturb.Add(ROW.Cells("AM").Value, ROW.Cells("Ενόχληση").Value)
                    End If
                    If Not dSelectedActivity.ContainsKey(ROW.Cells("AM").Value) Then dSelectedActivity.Add(ROW.Cells("AM").Value, ROW.Cells("Δραστ.").Value)
                End If
            Next

            Dim dialog As frmSelectAbsentStudents
            dialog = frmSelectAbsentStudents

            Dim period As Integer = CInt(Strings.Right(sender.Name, 1))
            Dim _Date As Date = CDate(DateTimePicker1.Value.ToString("yyyy/MM/dd"))
            Dim dDayName As String = GetDayNameByDate(DateTimePicker1.Value)
            Dim sqlTeacher As String = Replace(TeacherName, "'", "''")

            Dim _TimeTable As EnumerableRowCollection(Of DataRow) = TimeTable_.AsEnumerable.Where(Function(TimeTable) TimeTable("TeacherName") = TeacherName And TimeTable("Day") = dDayName And TimeTable("Period") = period)
            Dim _TimeTableColl = (From TimeTable In _TimeTable Select New With {.TmSynd = TimeTable.Item("TmSynd"), .Subject = TimeTable.Item("Subject")}).ToList

            Dim gvqq As New DataTable
            gvqq.Columns.Add("TmSynd", Type.GetType("System.String"))
            gvqq.Columns.Add("Subject", Type.GetType("System.String"))

            For Each gav In _TimeTableColl
                Dim dr As DataRow = gvqq.NewRow()
                dr("TmSynd") = GetRightTmSynd(TeacherName, DateTimePicker1.Value, gav.TmSynd)
                dr("Subject") = gav.Subject
                gvqq.Rows.Add(dr)
            Next

            If gvqq.Rows.Count > 0 Then
                If gvqq.Rows(0).Item("TmSynd").ToString = "" Then
                    Dim SubToList As DataTable
                    Dim dStr As String = "SELECT Substitutes.Period, TmSynd, SubToWho, FullName, Subject FROM " &
                        "[Substitutes] JOIN TimeTable on (TmSynd=SubToWho OR TeacherName=SubToWho) AND TimeTable.Period=Substitutes.Period " &
                        "WHERE (left(FullName,CHARINDEX(' Αντί',FullName))='" & sqlTeacher & "' OR FullName='" & sqlTeacher & "') AND dte='" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "' AND Day='" &
                        GetDayNameByDate(DateTimePicker1.Value) & "' AND Substitutes.Period=" & period & ""
                    SubToList = RunSqlAccessR(dStr)
                    If (SubToList.Rows.Count > 0) Then
                        If SubToList.Rows(0).Item("FullName").ToString.Contains("Αντί") Then
                            If IsNumeric(Strings.Right(SubToList.Rows(0).Item("FullName"), 1)) Then
                                dStr = "SELECT [Subject], [TmSynd] FROM [TimeTable] WHERE TeacherName='" & sqlTeacher & "' AND day='" & dDayName & "' AND Period=" & Strings.Right(SubToList.Rows(0).Item("FullName"), 1)
                                SubToList = RunSqlAccessR(dStr)
                                If SubToList.Rows.Count > 0 Then
                                    gvqq.Rows(0).Item("TmSynd") = SubToList.Rows(0).Item("TmSynd")
                                    gvqq.Rows(0).Item("Subject") = SubToList.Rows(0).Item("Subject")
                                End If
                            Else
                                Dim _TimeTable_ As EnumerableRowCollection(Of DataRow) = TimeTable_.AsEnumerable.Where(Function(TimeTable) TimeTable("TeacherName") = SubToList.Rows(0).Item("FullName").ToString And TimeTable("Day") = dDayName And TimeTable("Period") = period)
                                Dim _TimeTableColl_ = (From TimeTable In _TimeTable_ Select TimeTable.Item("Subject")).Distinct.ToList

                                If _TimeTableColl_.Count > 0 Then
                                    gvqq.Rows(0).Item("TmSynd") = SubToList.Rows(0).Item("TmSynd")
                                    gvqq.Rows(0).Item("Subject") = _TimeTableColl_(0)
                                    If _TimeTableColl_.Count > 1 Then AutoSelect = True
                                Else
                                    gvqq.Rows(0).Item("TmSynd") = SubToList.Rows(0).Item("TmSynd")
                                    gvqq.Rows(0).Item("Subject") = "Αλλαγή - " & SubToList.Rows(0).Item("Subject") & "(" & SubToList.Rows(0).Item("SubToWho") & ")"
                                End If
                            End If
                        Else
                            gvqq.Rows(0).Item("TmSynd") = SubToList.Rows(0).Item("TmSynd")
                            gvqq.Rows(0).Item("Subject") = "Αναπλήρωση(" & SubToList.Rows(0).Item("SubToWho") & ")"
                        End If
                    End If
                End If
                If gvqq.Rows(0).Item("TmSynd").ToString <> "" Then
                    RemoveHandler dialog.lnk_lblTmhmaSyndidaskalia.TextChanged, AddressOf dialog.Lnk_lblTmhmaSyndidaskalia_TextChanged
                    Dim TmhmaSyndidaskaliaSeClas As String = DateTimePicker1.Value.ToString("yyyy/MM/dd")
                    Dim gvHas As New DataTable
                    Dim gvqqr As String = "Teacher = '" & sqlTeacher & "' And AbDate = '" & TmhmaSyndidaskaliaSeClas & "' And Period = " & period & ""
                    Dim gvqqw() As DataRow = Absence_.Select(gvqqr)
                    If gvqqw.Count > 0 Then gvHas = gvqqw.CopyToDataTable
                    If gvHas.Rows.Count > 0 Then
                        Dim TmSynd As String = ""
                        Dim Subject As String = ""
                        If Not IsNothing(sender.Currentrow) Then
                            TmSynd = sender.CurrentRow.Cells("TmSynd").Value
                            Subject = sender.CurrentRow.Cells("Subject").Value
                        Else
                            TmSynd = gvHas.Rows(0).Item("TmSynd")
                            Subject = gvHas.Rows(0).Item("Subject")
                        End If
                        dialog.lnk_lblTmhmaSyndidaskalia.Text = TmSynd
                        dialog.lblSubject.Text = Subject
                    Else
                        dialog.lnk_lblTmhmaSyndidaskalia.Text = gvqq.Rows(0).Item("TmSynd").ToString
                        dialog.lblSubject.Text = gvqq.Rows(0).Item("Subject").ToString
                    End If
                    AddHandler dialog.lnk_lblTmhmaSyndidaskalia.TextChanged, AddressOf dialog.Lnk_lblTmhmaSyndidaskalia_TextChanged
                Else
                    TeacherHasNoLesson(dialog, period, sender)
                End If
            Else
                TeacherHasNoLesson(dialog, period, sender)
            End If

            dialog.lblPeriod.Text = period
            dialog.lblDate.Text = _Date.ToShortDateString
            dialog.DateTimePicker1.Value = _Date

            If AutoSelect Then
                dialog.Lnk_lblTmhmaSyndidaskalia_LinkClicked(Nothing, Nothing)
                AutoSelect = False
            End If

            dialog.ShowDialog()

            LoadAll()

            Dim LaterAbsencesDeleted As Boolean = False
            For Each vegetarianis As DataGridViewRow In sender.Rows
                If vegetarianis.Index <> -1 Then
                    vegetarianis.Cells("Καθυστέρηση").Value = If(dSelectedAbsents.ContainsKey(vegetarianis.Cells("AM").Value), dSelectedAbsents(vegetarianis.Cells("AM").Value), "")
                    If dSelectedAbsents.ContainsKey(vegetarianis.Cells("AM").Value) Then
                        Dim pey As String = "UPDATE Absence SET Delay = " & dSelectedAbsents(CLng(vegetarianis.Cells("AM").Value)) & " WHERE AbDate='" & _Date.ToString("yyyy/MM/dd") & "' AND Period=" & period & " AND StudentID=" & vegetarianis.Cells("StudentID").Value & " AND Teacher='" & sqlTeacher & "';"
                        RunSqlAccessR(pey)

                        Dim rows() As DataRow = Absence_.Select("AbDate='" & _Date.ToString("yyyy/MM/dd") & "' " & "AND Period=" & period & " AND StudentID=" & vegetarianis.Cells("StudentID").Value & " AND Teacher='" & sqlTeacher & "'")

                        If rows.Count > 0 Then rows(0).Item("Delay") = dSelectedAbsents(CLng(vegetarianis.Cells("AM").Value))

                        pey = "SELECT [AbsenceID], [StudentID], [AbDate], [Period], [Teacher] FROM [Absence] WHERE AbDate='" & _Date.ToString("yyyy/MM/dd") & "' AND Period>" & CStr(period) & " AND Teacher='" & sqlTeacher & "' AND StudentID=" & vegetarianis.Cells("StudentID").Value & ""

                        gvqq = RunSqlAccessR(pey)
                        If gvqq.Rows.Count > 0 Then

                            Dim gvsd As String
                            If gvqq.Rows.Count = 1 Then
                                gvsd = "Έχετε βάλει απουσία στο μαθητή/τρια: " & vegetarianis.Cells("AM").Value & " " & vegetarianis.Cells("Επίθετο").Value & " " & vegetarianis.Cells("Όνομα").Value & " " & vegetarianis.Cells("Τμήμα").Value & " " & " σε επόμενη περίοδο."
                                gvsd += vbCrLf & "Θέλετε να διαγράψετε την απουσία της επόμενης περιόδου;"
                            Else
                                gvsd = "Έχετε βάλει απουσίες στο μαθητή/τρια: " & vegetarianis.Cells("AM").Value & " " & vegetarianis.Cells("Επίθετο").Value & " " & vegetarianis.Cells("Όνομα").Value & " " & vegetarianis.Cells("Τμήμα").Value & " " & " σε επόμενες περιόδους."
                                gvsd += vbCrLf & "Θέλετε να διαγράψετε τις απουσίες των επόμενων περιόδων;"
                            End If

                            If MsgBox(gvsd, vbYesNo + vbInformation, "Διαγραφή") = vbYes Then
                                For Each itm As DataRow In gvqq.Rows
                                    pey = "DELETE FROM Absence WHERE (((AbsenceID)=" & itm("AbsenceID") & "));" ' Διαγραφή απουσίας
                                    RunSqlAccessR(pey)

                                    Dim gvwsd As String = "AbDate='" & itm("AbDate") & "' AND Period=" & itm("Period") & " AND StudentID=" & itm("StudentID") & " AND Teacher='" & Replace(itm("Teacher").ToString, "'", "''") & "'"
                                    Dim gvwsdr() As DataRow = Absence_.Select(gvwsd)
                                    For Each itt As DataRow In gvwsdr
                                        Absence_.Rows.Remove(itt)
                                    Next
                                Next
                                ' The grids are reloaded after the loop, which still reads this grid's rows.
                                LaterAbsencesDeleted = True
                            End If
                        End If
                    End If

                    If vegetarianis.Index <> -1 Then
                        If dAdixnhCollection.ContainsKey(vegetarianis.Cells("AM").Value) Then
                            vegetarianis.Cells("Άδ. Εξ.").Value = dAdixnhCollection(vegetarianis.Cells("AM").Value)
                            Dim gvqA As Object = "UPDATE Absence SET ExcusePermit = " & If(dAdixnhCollection(CLng(vegetarianis.Cells("AM").Value)), 1, 0) & " WHERE AbDate='" & _Date.ToString("yyyy/MM/dd") & "' AND Period=" & period & " AND StudentID=" & vegetarianis.Cells("StudentID").Value & " AND Teacher='" & sqlTeacher & "';"
                            RunSqlAccessR(gvqA)

                            Dim gvwr As String = "AbDate='" & _Date.ToString("yyyy/MM/dd") & "' AND Period=" & period & " AND StudentID=" & vegetarianis.Cells("StudentID").Value & " AND Teacher='" & sqlTeacher & "'"
                            Dim gvwrr() As DataRow = Absence_.Select(gvwr)
                            If gvwrr.Count > 0 Then gvwrr(0).Item("ExcusePermit") = dAdixnhCollection(CLng(vegetarianis.Cells("AM").Value))
                        End If
                    End If
                    If vegetarianis.Index <> -1 Then
                        vegetarianis.Cells("Στολή").Value = If(dSelectedUniform.ContainsKey(vegetarianis.Cells("AM").Value), dSelectedUniform(vegetarianis.Cells("AM").Value), False)
                        If dSelectedUniform.ContainsKey(vegetarianis.Cells("AM").Value) Then
                            Dim gvqB As Object = "UPDATE Absence SET Uniform = " & If(dSelectedUniform(CLng(vegetarianis.Cells("AM").Value)), 1, 0) & " WHERE AbDate='" & _Date.ToString("yyyy/MM/dd") & "' AND Period=" & period & " AND StudentID=" & vegetarianis.Cells("StudentID").Value & " AND Teacher='" & sqlTeacher & "';"
                            RunSqlAccessR(gvqB)
                            Dim gvqwr As String = "AbDate='" & _Date.ToString("yyyy/MM/dd") & "' AND Period=" & period & " AND StudentID=" & vegetarianis.Cells("StudentID").Value & " AND Teacher='" & sqlTeacher & "'"
                            Dim gvqwrr() As DataRow = Absence_.Select(gvqwr)
                            If gvqwrr.Count > 0 Then gvqwrr(0).Item("Uniform") = dSelectedUniform(CLng(vegetarianis.Cells("AM").Value))
                        End If
                    End If
                    If vegetarianis.Index <> -1 Then
                        vegetarianis.Cells("Ενόχληση").Value = If(cSelectedDisturb.ContainsKey(vegetarianis.Cells("AM").Value), cSelectedDisturb(vegetarianis.Cells("AM").Value), False)
                        If cSelectedDisturb.ContainsKey(vegetarianis.Cells("AM").Value) Then
                            Dim gvqc As Object = "UPDATE Absence SET Disturb = " & If(cSelectedDisturb(CLng(vegetarianis.Cells("AM").Value)), 1, 0) & " WHERE AbDate='" & _Date.ToString("yyyy/MM/dd") & "' AND Period=" & period & " AND StudentID=" & vegetarianis.Cells("StudentID").Value & " AND Teacher='" & sqlTeacher & "';"
                            RunSqlAccessR(gvqc)

                            Dim gvrq As String = "AbDate='" & _Date.ToString("yyyy/MM/dd") & "' AND Period=" & period & " AND StudentID=" & vegetarianis.Cells("StudentID").Value & " AND Teacher='" & sqlTeacher & "'"
                            Dim gvrqq() As DataRow = Absence_.Select(gvrq)
                            If gvrqq.Count > 0 Then gvrqq(0).Item("Disturb") = cSelectedDisturb(CLng(vegetarianis.Cells("AM").Value))
                        End If
                    End If

                    If vegetarianis.Index <> -1 Then
                        vegetarianis.Cells("Δραστ.").Value = If(dSelectedActivity.ContainsKey(vegetarianis.Cells("AM").Value), dSelectedActivity(vegetarianis.Cells("AM").Value), vegetarianis.Cells("Δραστ.").Value)
                        If dSelectedActivity.ContainsKey(vegetarianis.Cells("AM").Value) Then
                            Dim gvqd As Object = "UPDATE Absence SET GoneToActivity = " & If(dSelectedActivity(CLng(vegetarianis.Cells("AM").Value)), 1, 0) & " WHERE AbDate='" & _Date.ToString("yyyy/MM/dd") & "' AND Period=" & period & " AND StudentID=" & vegetarianis.Cells("StudentID").Value & " AND Teacher='" & sqlTeacher & "';"
                            RunSqlAccessR(gvqd)

                            Dim gvty As String = "AbDate='" & _Date.ToString("yyyy/MM/dd") & "' AND Period=" & period & " AND StudentID=" & vegetarianis.Cells("StudentID").Value & " AND Teacher='" & sqlTeacher & "'"
                            Dim gvtyy() As DataRow = Absence_.Select(gvty)
                            If gvtyy.Count > 0 Then gvtyy(0).Item("GoneToActivity") = dSelectedActivity(CLng(vegetarianis.Cells("AM").Value))
                        End If
                    End If
                End If
            Next
            If LaterAbsencesDeleted Then LoadAll()
            dialog.Dispose()
        End If
        Cursor = Cursors.Default
    End Sub

End Class
