' Gathers the exam slots (room, date, start time) ticked in the tvRooms tree and prints a
' room-and-date programme for them. GetSelectedRoomsDatesTimes reads every subject, room, time and
' date combination in one query, optionally narrows it to rows with facilities or special breaks,
' then matches each checked tree node against it in memory. It fills four parallel ByRef arrays
' with one entry per subject found in each slot. The two button handlers call it, stop when
' nothing matched, set the PrintWithTeachers and PrintWithTeaching flags, and hand over to
' PrintRoomDateProgram, which resets the shared page and record counters before printing or
' previewing.
Imports System.Drawing.Printing

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Callers pass Nothing for all four arrays; each array grows by one entry per match, so after
    ''' the call Rooms, Dates, Times and Subjects have equal length and entry i of each describes
    ''' the same slot and subject. If no checked slot matches, Rooms, Dates and Times come back as
    ''' Nothing. When both optional flags are True, the small_breaks_catalog query replaces the
    ''' facilities_only result.
    ''' </summary>
    Private Sub GetSelectedRoomsDatesTimes(ByRef Rooms() As String, ByRef Dates() As Date, ByRef Times() As Date, ByRef Subjects() As String, Optional facilities_only As Boolean = False, Optional small_breaks_catalog As Boolean = False)
        Dim sqlstr As String
        'Depending on the radio button chosen the tree holds either rooms with dates or dates with rooms, thus we loop through the nodes of our treeview.
        If rbRooms.Checked = True Then
            'If we chose rooms, we loop for rooms and then dates.
            sqlstr = "SELECT DISTINCT tblExams_Students.ExamsSubject, ExamRoom, tblExams_Subjects.StartTime, ExamDate, facilities
FROM [tblExams_Students]
  JOIN Students ON Students.AM=tblExams_Students.AM
  JOIN tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject
  JOIN tblExams_TimeTable ON tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject
  ORDER BY ExamsSubject"
            ' One row per distinct combination of subject, room, start time, date and facilities
            ' over all enrolled students; every checked node below is filtered against this table
            ' instead of issuing its own query.
            Dim dt2 As DataTable = RunSqlAccessR(sqlstr, -10, 0)
            Dim datarows() As System.Data.DataRow

            If facilities_only = True Then
                ' Keeps only rows whose facilities value compares greater than 1; setting dt2 to
                ' Nothing when none qualify makes every checked slot below fall into the undo
                ' branch, so the call returns no selection.
                datarows = dt2.Select("facilities >'" & 1 & "'")
                If datarows.Length > 0 Then
                    dt2 = datarows.CopyToDataTable
                Else
                    dt2 = Nothing
                End If
            End If

            If small_breaks_catalog = True Then
                ' The extra join to tblSpecialNeedsStudents brings in the diefkolynseis column and
                ' already limits rows to facilities greater than 1, so this replaces dt2 rather
                ' than refining the facilities_only result.
                sqlstr = "SELECT DISTINCT tblExams_Students.ExamsSubject, ExamRoom, tblExams_Subjects.StartTime, ExamDate, facilities, diefkolynseis
FROM [tblExams_Students]
  JOIN Students ON Students.AM=tblExams_Students.AM
  JOIN tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject
  JOIN tblExams_TimeTable ON tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject
  JOIN tblSpecialNeedsStudents ON tblSpecialNeedsStudents.AM=tblExams_Students.AM
  WHERE facilities>1
  ORDER BY ExamsSubject"
                dt2 = RunSqlAccessR(sqlstr, -10, 0)
                ' The integer 14 is converted to the text 14, so a row is kept when its
                ' diefkolynseis text contains those two characters anywhere.
                Dim query_list = From sql1 In dt2.AsEnumerable Where sql1.Item("diefkolynseis").ToString.Contains(14) Select sql1
                If query_list.Count > 0 Then
                    dt2 = query_list.CopyToDataTable

                Else
                    dt2 = Nothing
                End If
            End If

            'We create a new datatable
            Dim dt As DataTable
            ' Only the first root node is walked; in this branch its children are rooms and their
            ' children are the date and time slots.
            If tvRooms.Nodes.Count > 0 Then
                For Each deiktis As TreeNode In tvRooms.Nodes(0).Nodes
                    For Each deiktis2 As TreeNode In deiktis.Nodes
                        'For each room and date node that is checked
                        If deiktis2.Checked = True Then
                            'We create a room array for pages.
                            If IsNothing(Rooms) Then
                                ReDim Rooms(0)
                            Else
                                ' ReDim Preserve to the current Length adds exactly one slot, e.g.
                                ' Length 2 becomes indices 0 to 2, so the new entry is always
                                ' written at Length - 1.
                                ReDim Preserve Rooms(Rooms.Length)
                            End If
                            ' In the rooms layout the room name is the parent node's text.
                            Rooms(Rooms.Length - 1) = deiktis.Text
                            If IsNothing(Dates) Then
                                ReDim Dates(0)
                            Else
                                ReDim Preserve Dates(Dates.Length)
                            End If
                            ' Mid is 1-based, so characters 5 to 14 of the slot node's text must
                            ' hold the date in the form's format and characters 16 to 20 the time;
                            ' text that does not fit makes ParseExact throw a FormatException.
                            Dates(Dates.Length - 1) = Date.ParseExact(Mid(deiktis2.Text, 5, 10), format, System.Globalization.DateTimeFormatInfo.InvariantInfo, Globalization.DateTimeStyles.None)
                            If IsNothing(Times) Then
                                ReDim Times(0)
                            Else
                                ReDim Preserve Times(Times.Length)
                            End If
                            ' The text holds no date part, so the parsed value carries the current
                            ' date; only its hour and minute are used below.
                            Times(Times.Length - 1) = Date.ParseExact(Mid(deiktis2.Text, 16, 5), "HH:mm", System.Globalization.DateTimeFormatInfo.InvariantInfo)
                            Dim a As String = Rooms(Rooms.Length - 1)
                            ' The date is rendered as yyyy/MM/dd so that it can be compared with
                            ' ExamDate inside the DataTable filter string.
                            Dim b As String = Dates(Dates.Length - 1).ToString("yyyy/MM/dd")
                            Dim c As String = Times(Times.Length - 1).ToString("HH:mm")
                            'We now troll through the rows to see which students took an exam in what room relative to the selected date or time.
                            If Not IsNothing(dt2) Then
                                'If no rows are found we continue the next row.
                                Dim datarows1() As System.Data.DataRow
                                ' The trailing % lets a StartTime that continues past the minutes,
                                ' such as 09:00:00, still match 09:00.
                                datarows1 = dt2.Select("ExamRoom='" & a & "' AND StartTime Like '" + c + "%' AND ExamDate='" & b & "'")
                                If datarows1.Length > 0 Then
                                    dt = datarows1.CopyToDataTable
                                    If IsNothing(Subjects) Then
                                        ReDim Subjects(0)
                                    Else
                                        ReDim Preserve Subjects(Subjects.Length)
                                    End If
                                    ' The first matching row supplies the slot's first subject;
                                    ' the loop below adds the remaining distinct subjects.
                                    Subjects(Subjects.Length - 1) = dt.Rows(0).Item("ExamsSubject")
                                    Dim datarows2() As System.Data.DataRow
                                    Dim emfanise_sust As Boolean = False
                                    ' Each pass drops all rows of the subject currently in row 0
                                    ' and records the next one, e.g. rows for subjects A, A, B, C
                                    ' yield A, then B, then C, and the loop ends when the filter
                                    ' leaves nothing.
                                    While emfanise_sust = False
                                        datarows2 = dt.Select("ExamsSubject<>'" & dt.Rows(0).Item("ExamsSubject") & "'")
                                        If datarows2.Length > 0 Then
                                            dt = datarows2.CopyToDataTable
                                            ReDim Preserve Rooms(Rooms.Length)
                                            ' Each extra subject repeats the slot's room, date and
                                            ' time so the four arrays stay parallel.
                                            Rooms(Rooms.Length - 1) = Rooms(Rooms.Length - 2)
                                            ReDim Preserve Dates(Dates.Length)
                                            Dates(Dates.Length - 1) = Dates(Dates.Length - 2)
                                            ReDim Preserve Times(Times.Length)
                                            Times(Times.Length - 1) = Times(Times.Length - 2)
                                            ReDim Preserve Subjects(Subjects.Length)
                                            Subjects(Subjects.Length - 1) = dt.Rows(0).Item("ExamsSubject")
                                        Else
                                            emfanise_sust = True
                                        End If
                                    End While
                                Else
                                    ' No rows for this slot, so the room, date and time just added
                                    ' are removed again; Subjects was not grown here and needs no
                                    ' undo. For example, a length of 3 shrinks to indices 0 and 1.
                                    Dim slotCount As Integer = Rooms.Length
                                    If slotCount = 1 Then
                                        ' When the removed entry was the only one, the arrays go
                                        ' back to Nothing, because ReDim Preserve cannot shrink to
                                        ' zero elements here, and that lets the caller's IsNothing
                                        ' check detect an empty selection.
                                        Rooms = Nothing
                                        Dates = Nothing
                                        Times = Nothing
                                    Else
                                        ReDim Preserve Rooms(slotCount - 2)
                                        ReDim Preserve Dates(slotCount - 2)
                                        ReDim Preserve Times(slotCount - 2)
                                    End If
                                End If
                            Else
                                'If no rows are found we continue the next row.
                                Dim slotCount As Integer = Rooms.Length
                                ' dt2 is Nothing when a filter left no rows, so the slot just
                                ' added is undone exactly as in the no-match case above.
                                If slotCount = 1 Then
                                    Rooms = Nothing
                                    Dates = Nothing
                                    Times = Nothing
                                Else
                                    ReDim Preserve Rooms(slotCount - 2)
                                    ReDim Preserve Dates(slotCount - 2)
                                    ReDim Preserve Times(slotCount - 2)
                                End If
                            End If
                        End If
                    Next deiktis2
                Next deiktis
            End If
        Else
            ' Dates layout: the same query and filters, but the tree is inverted, so the parent
            ' nodes are date and time slots and their children are rooms.
            sqlstr = "SELECT DISTINCT tblExams_Students.ExamsSubject, ExamRoom, tblExams_Subjects.StartTime, ExamDate, facilities
FROM [tblExams_Students]
  JOIN Students ON Students.AM=tblExams_Students.AM
  JOIN tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject
  JOIN tblExams_TimeTable ON tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject
  ORDER BY ExamsSubject"

            Dim dt2 As DataTable = RunSqlAccessR(sqlstr, -10, 0)
            Dim datarows() As System.Data.DataRow
            If facilities_only = True Then
                ' Same facilities filter as the rooms branch; Nothing again means no slot can
                ' match.
                datarows = dt2.Select("facilities >'" & 1 & "'")
                If datarows.Length > 0 Then
                    dt2 = datarows.CopyToDataTable
                Else
                    dt2 = Nothing
                End If
            End If

            If small_breaks_catalog = True Then
                ' Same special-breaks query as the rooms branch, replacing any facilities_only
                ' result.
                sqlstr = "  SELECT DISTINCT tblExams_Students.ExamsSubject, ExamRoom, tblExams_Subjects.StartTime, ExamDate, facilities, diefkolynseis
FROM [tblExams_Students]
  JOIN Students ON Students.AM=tblExams_Students.AM
  JOIN tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject
  JOIN tblExams_TimeTable ON tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject
  JOIN tblSpecialNeedsStudents ON tblSpecialNeedsStudents.AM=tblExams_Students.AM
  WHERE facilities>1
  ORDER BY ExamsSubject"

                dt2 = RunSqlAccessR(sqlstr, -10, 0)
                ' Keeps rows whose diefkolynseis text contains 14, as in the rooms branch.
                Dim query_list = From sql2 In dt2.AsEnumerable Where sql2.Item("diefkolynseis").ToString.Contains(14) Select sql2
                If query_list.Count > 0 Then
                    dt2 = query_list.CopyToDataTable
                Else
                    dt2 = Nothing
                End If
            End If

            'We create a new datatable
            Dim dt As DataTable
            If tvRooms.Nodes.Count > 0 Then
                ' Here each parent node is a date and time slot and each checked child is a room
                ' within it.
                For Each deiktis As TreeNode In tvRooms.Nodes(0).Nodes
                    For Each deiktis2 As TreeNode In deiktis.Nodes
                        'For each room and date node that is checked.
                        If deiktis2.Checked = True Then
                            'We create a room array for pages.
                            If IsNothing(Rooms) Then
                                ReDim Rooms(0)
                            Else
                                ReDim Preserve Rooms(Rooms.Length)
                            End If
                            ' The room now comes from the child node, while the date and time
                            ' below are read from the parent's text at the same character
                            ' positions as before.
                            Rooms(Rooms.Length - 1) = deiktis2.Text
                            If IsNothing(Dates) Then
                                ReDim Dates(0)
                            Else
                                ReDim Preserve Dates(Dates.Length)
                            End If
                            Dates(Dates.Length - 1) = Date.ParseExact(Mid(deiktis.Text, 5, 10), format, System.Globalization.DateTimeFormatInfo.InvariantInfo, Globalization.DateTimeStyles.None)
                            If IsNothing(Times) Then
                                ReDim Times(0)
                            Else
                                ReDim Preserve Times(Times.Length)
                            End If
                            Times(Times.Length - 1) = CDate(Mid(deiktis.Text, 16, 5))
                            ' The value parsed with the exact HH:mm pattern is the one kept for
                            ' Times, and it is then formatted back to HH:mm for the filter.
                            Times(Times.Length - 1) = Date.ParseExact(Mid(deiktis.Text, 16, 5), "HH:mm", System.Globalization.DateTimeFormatInfo.InvariantInfo)
                            Dim a As String = Rooms(Rooms.Length - 1)
                            Dim b As String = Dates(Dates.Length - 1).ToString("yyyy/MM/dd")
                            Dim c As String = Times(Times.Length - 1).ToString("HH:mm")
                            'We now troll through the rows to see which students took an exam in what room relative to the selected date or time.
                            If Not IsNothing(dt2) Then
                                'If no rows are found we continue the next row.
                                Dim datarows1() As System.Data.DataRow
                                ' The room, time and date filter matches the rooms branch, with
                                ' the values taken from the inverted node roles.
                                datarows1 = dt2.Select("ExamRoom='" & a & "' AND StartTime Like '" + c + "%' AND ExamDate='" & b & "'")
                                If datarows1.Length > 0 Then
                                    dt = datarows1.CopyToDataTable
                                    If IsNothing(Subjects) Then
                                        ReDim Subjects(0)
                                    Else
                                        ReDim Preserve Subjects(Subjects.Length)
                                    End If

                                    Subjects(Subjects.Length - 1) = dt.Rows(0).Item("ExamsSubject")

                                    Dim datarows2() As System.Data.DataRow
                                    Dim emfanise_sust As Boolean = False
                                    ' Collects every distinct subject in the slot, duplicating
                                    ' room, date and time for each, as in the rooms branch.
                                    While emfanise_sust = False
                                        datarows2 = dt.Select("ExamsSubject<>'" & dt.Rows(0).Item("ExamsSubject") & "'")
                                        If datarows2.Length > 0 Then
                                            dt = datarows2.CopyToDataTable
                                            ReDim Preserve Rooms(Rooms.Length)
                                            Rooms(Rooms.Length - 1) = Rooms(Rooms.Length - 2)
                                            ReDim Preserve Dates(Dates.Length)
                                            Dates(Dates.Length - 1) = Dates(Dates.Length - 2)
                                            ReDim Preserve Times(Times.Length)
                                            Times(Times.Length - 1) = Times(Times.Length - 2)

                                            ReDim Preserve Subjects(Subjects.Length)
                                            Subjects(Subjects.Length - 1) = dt.Rows(0).Item("ExamsSubject")
                                        Else
                                            emfanise_sust = True
                                        End If

                                    End While

                                Else
                                    ' No match: drop the entry just added, or reset all three
                                    ' arrays to Nothing if it was the only one.
                                    Dim booklen1 As Integer = Rooms.Length
                                    If booklen1 = 1 Then
                                        Rooms = Nothing
                                        Dates = Nothing
                                        Times = Nothing
                                    Else
                                        ReDim Preserve Rooms(booklen1 - 2)
                                        ReDim Preserve Dates(booklen1 - 2)
                                        ReDim Preserve Times(booklen1 - 2)
                                    End If
                                End If

                            Else
                                'If no rows are found we continue the next row.
                                Dim booklen2 As Integer = Rooms.Length
                                ' dt2 is Nothing, so the slot is undone the same way.
                                If booklen2 = 1 Then
                                    Rooms = Nothing
                                    Dates = Nothing
                                    Times = Nothing
                                Else
                                    ReDim Preserve Rooms(booklen2 - 2)
                                    ReDim Preserve Dates(booklen2 - 2)
                                    ReDim Preserve Times(booklen2 - 2)
                                End If
                            End If
                        End If
                    Next deiktis2
                Next deiktis
            End If
        End If
    End Sub

    Private Sub CmdPrintRoomDate_Click(sender As Object, e As EventArgs) Handles cmdPrintRoomDate.Click
        ' The arrays must start as Nothing, because GetSelectedRoomsDatesTimes uses IsNothing to
        ' decide whether to create or extend them.
        Dim Rooms() As String = Nothing
        Dim Dates() As Date = Nothing
        Dim Times() As Date = Nothing
        Dim Subjects() As String = Nothing

        GetSelectedRoomsDatesTimes(Rooms, Dates, Times, Subjects)
        ' Rooms is Nothing only when no checked slot matched any row, so there is nothing to
        ' print.
        If IsNothing(Rooms) Then
            Exit Sub
        End If
        ' Printing flags read elsewhere; this button prints the programme without teachers or
        ' teaching.
        PrintWithTeachers = False
        PrintWithTeaching = False
        PrintRoomDateProgram()
    End Sub
    Private Sub CmdPrintRoomDateSup_Click(sender As Object, e As EventArgs) Handles cmdPrintRoomDateSup.Click
        Dim Rooms() As String = Nothing
        Dim Dates() As Date = Nothing
        Dim Times() As Date = Nothing
        Dim Subjects() As String = Nothing

        GetSelectedRoomsDatesTimes(Rooms, Dates, Times, Subjects)
        If IsNothing(Rooms) Then
            Exit Sub
        End If
        ' Same flow as the plain button, but with the teachers included.
        PrintWithTeachers = True
        PrintWithTeaching = False
        PrintRoomDateProgram()
    End Sub

    Public Sub PrintRoomDateProgram()

        ' These counters track the current page and record across PrintPage calls, so each report
        ' run must start from zero.
        PageNo = 1

        LastRec = 0

        stTeaching_All = ""
        LastRec2 = 0

        ' Set up the document to print.
        Dim pd As New Printing.PrintDocument

        ' PrintPage is raised once per page until the handler leaves HasMorePages False.
        AddHandler pd.PrintPage, AddressOf Me.PrintDocumentRoomDate_PrintPage
        ' Also reset at the start of each rendering, so printing from the preview starts again
        ' at the first page and record.
        AddHandler pd.BeginPrint, AddressOf ResetReportCounters
        ' Display a print dialog.
        Dim print_dialog As New PrintDialog
        ' Portrait layout on A4 paper when the printer offers it.
        pd.DefaultPageSettings.Landscape = False

        Dim k As Integer
        ' Takes the first A4 size the printer lists; if none is listed, the printer's default
        ' paper size stays.
        For k = 0 To pd.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If pd.DefaultPageSettings.PrinterSettings.PaperSizes(k).Kind = System.Drawing.Printing.PaperKind.A4 Then
                pd.DefaultPageSettings.PaperSize = pd.DefaultPageSettings.PrinterSettings.PaperSizes(k)
                Exit For
            End If
        Next k
        ' Margins are in hundredths of an inch, so 54 is about 0.54 inch and the bottom margin of
        ' 80 leaves more room at the foot of the page.
        pd.DefaultPageSettings.Margins.Left = 54
        pd.DefaultPageSettings.Margins.Right = 54
        pd.DefaultPageSettings.Margins.Top = 50
        pd.DefaultPageSettings.Margins.Bottom = 80
        print_dialog.Document = pd
        Dim result As DialogResult = print_dialog.ShowDialog()
        ' OK prints straight to the chosen printer; any other result, including Cancel, opens a
        ' preview instead.
        If result = DialogResult.OK Then
            pd.Print()
        Else
            Dim print_preview_dialog As New PrintPreviewDialog() With {.Document = pd}
            ' The preview renders the document itself, and the BeginPrint handler resets the
            ' counters for that run.
            print_preview_dialog.ShowDialog()
            print_preview_dialog.Dispose()

        End If
        ' Both dialogs and the document are disposed once printing or preview has finished,
        ' because ShowDialog blocks until the user closes it.
        print_dialog.Dispose()
        pd.Dispose()
    End Sub

End Class
