' Writes the room and supervisor layout shown in the room grids back to the database for the exam
' session selected in dgvExamDates. The save handler first checks that every room block has a room
' name, then reads the session's date and start time. It refreshes the in-memory table copies and
' snapshots the session's current room/supervisor pairs and extra rooms. Next it updates
' tblExams_Students student by student, choosing a supervisor for each, and retargets extra rooms.
' After a second refresh it replays ExamRoomChanges against the earlier snapshot, then marks the
' grids as saved.
Imports System.Globalization

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form


    Private Sub CmdSaveRooms_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles cmdSaveRooms.Click
        ' With no selected session there is nothing to save; the cursor has not been changed yet,
        ' so a plain exit is enough.
        If IsNothing(dgvExamDates.CurrentRow) Then Exit Sub

        Cursor = Cursors.WaitCursor

        'Check if all Classes have rooms
        Dim col As Integer
        ' Room blocks are six columns wide and start at column 1, and dgvRooms row 0 holds each
        ' block's room name under a column named by its index. With 13 columns the loop checks
        ' columns "1" and "7".
        For col = 1 To dgvRooms.ColumnCount - 1 Step 6
            Dim room As String = dgvRooms.Item(Convert.ToString(col), 0).Value
            ' A cell holding Nothing also equals "" in VB string comparison, so an unassigned
            ' block stops the save.
            If room = "" Then
                MsgBox("Υπάρχουν μαθητές χωρίς αίθουσα." + vbCrLf +
                       "Η αποθήκευση ακυρώθηκε.", MsgBoxStyle.Information, "Αδύνατη Αποθήκευση")
                ' The wait cursor is restored before this early exit because the normal reset only
                ' runs at the end of the handler.
                Cursor = Cursors.Default
                Exit Sub
            End If
        Next

        'Get date time from dgv 
        Dim sD As String = dgvExamDates.CurrentRow.Cells("Ημερομηνία").Value
        ' The date text must match the form's format field exactly under the invariant culture,
        ' otherwise ParseExact throws.
        Dim d As Date = Date.ParseExact(sD, format, DateTimeFormatInfo.InvariantInfo, DateTimeStyles.None)
        Dim t As Date = dgvExamDates.CurrentRow.Cells("Ώρα Έναρξης").Value

        ' Refreshing before the queries makes q3 and q13 reflect the database as it was before
        ' this save writes anything.
        CopyTabletblExams_Students_()
        CopyTabletblExams_TimeTable_()
        CopyTabletblExams_ExtraRooms_()

        Dim q = From tt In tblExams_TimeTable_
                Join st In tblExams_Students_
                    On tt("ExamsSubject") Equals st("ExamsSubject")
                Where tt("ExamDate") = d AndAlso tt("StartTime") = t
        Dim q2 = From a In q
                 Order By a.tt("ExamDate"), a.tt("StartTime"), a.st("ExamRoom")
                 Select New With {.ExamRoom = a.st("ExamRoom"), .Supervisor = a.st("Supervisor"),
                                  .ExamDate = a.tt("ExamDate"), .StartTime = a.tt("StartTime")}
        ' ToList materialises the values now, so the ExamRoomChanges loop later sees the pre-save
        ' room and supervisor of each room even after the updates below.
        Dim q3 = q2.Distinct().ToList()

        Dim q11 = From er In tblExams_ExtraRooms_
                  Where er("ExamDate") = d AndAlso er("StartTime") = t
        Dim q12 = From er In q11
                  Select New With {.tblExams_ExtraRoomsID = er("tblExams_ExtraRoomsID"), .ExamRoom = er("ExamRoom"),
                                   .ExamDate = er("ExamDate"), .StartTime = er("StartTime")}
        ' This is the pre-save snapshot of the session's extra rooms, kept with their IDs so they
        ' can be updated by key later.
        Dim q13 = q12.Distinct().ToList()

        Dim strSQL3 As String =
                "SELECT tblExams_StudentsID, AM, tblExams_Students.ExamsSubject, facilities, ExamRoom, Supervisor " &
                "FROM tblExams_Students JOIN tblExams_TimeTable " &
                "ON tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject " &
                "WHERE ExamDate='" & d.ToString("yyyy/MM/dd") & "' And StartTime Like '" & t.ToString("HH:mm") & "%'"

        ' This is the reference for the supervisor lookups below. The date is matched as
        ' yyyy/MM/dd, and the start time by its HH:mm prefix, so any stored value beginning with
        ' "09:00" matches a 09:00 session.
        Dim tb As DataTable = RunSqlAccessR(strSQL3, -10, 0)

        'Update Classes Room, Supervisors
        'in a dgv in order to be shown in Reports
        For col = 1 To dgvStudentsPerRoom.ColumnCount - 1 Step 6
            ' Each block's room name is taken from dgvRooms row 0 at the same column index as the
            ' student block.
            Dim room As String = dgvRooms.Item(Convert.ToString(col), 0).Value
            ' The value left here after the row loop is that of the block's last processed
            ' student, and it drives the extra-room update after the loop.
            Dim Supervisor As String = ""
            ' Each block holds Room_Vacancies student rows; empty or DBNull cells are empty seats
            ' and are skipped.
            For rw = 0 To Room_Vacancies - 1
                If IsDBNull(dgvStudentsPerRoom.Item(col, rw).Value) OrElse
                        dgvStudentsPerRoom.Item(col, rw).Value = "" Then Continue For
                Dim AM As String = dgvStudentsPerRoom.Item(col, rw).Value
                ' The subject sits four columns to the right of the student ID. Combined subjects
                ' joined by " | " are looked up by their first part only, so "A | B" searches for
                ' "A".
                Dim subject As String = dgvStudentsPerRoom.Item(col + 4, rw).Value
                Dim subjects As String = ""
                Supervisor = ""
                If subject.Contains(" | ") Then ' if more than 1 students take the exams
                    Dim spl As String() = subject.Split(New String() {" | "},
                                             StringSplitOptions.RemoveEmptyEntries)
                    subjects = spl(0)
                Else
                    subjects = subject
                End If

                'search for Supervisor in tb
                Dim q4 = From all In tb
                         Where all("AM") = AM AndAlso
                               all("ExamsSubject") = subjects
                         Select all("Supervisor")
                         Distinct

                'New approach
                If q4.Count > 0 Then
                    ' The first lookup finds the supervisor already stored for this student and
                    ' subject, and takes the first one.
                    Supervisor = q4(0)
                Else
                    ' Second lookup: scan the whole block for any student whose stored room
                    ' already equals this block's room, and take that student's supervisor.
                    For rw1 = 0 To Room_Vacancies - 1
                        If IsDBNull(dgvStudentsPerRoom.Item(col, rw1).Value) OrElse
                        dgvStudentsPerRoom.Item(col, rw1).Value = "" Then Continue For

                        Dim AM1 As String = dgvStudentsPerRoom.Item(col, rw1).Value
                        Dim subject1 As String = dgvStudentsPerRoom.Item(col + 4, rw1).Value
                        Dim subjects1 As String = ""
                        If subject1.Contains(" | ") Then ' if more than 1 students take the exams
                            Dim spl As String() = subject1.Split(New String() {" | "},
                                             StringSplitOptions.RemoveEmptyEntries)
                            subjects1 = spl(0)
                        Else
                            subjects1 = subject1
                        End If
                        Dim room1 As String = dgvRooms.Item(Convert.ToString(col), 0).Value

                        Dim q41 = From all In tb
                                  Where all("AM") = AM1 AndAlso
                                        all("ExamsSubject") = subjects1 AndAlso
                                        all("ExamRoom").ToString() = room1
                                  Select all("Supervisor")
                                  Distinct

                        If q41.Count > 0 Then
                            Supervisor = q41(0)
                            Exit For
                        End If
                    Next

                    'If not found in tb then search the supervisors of all students in the room
                    If Supervisor = "" Then
                        ' Third lookup: collect every student ID in the block and accept a
                        ' supervisor only if all students that have one agree. A second, different
                        ' supervisor clears the value and stops the scan.
                        Dim AMs As String() = Nothing
                        For rw_ = 0 To Room_Vacancies - 1
                            If IsDBNull(dgvStudentsPerRoom.Item(col, rw_).Value) OrElse
                            dgvStudentsPerRoom.Item(col, rw_).Value = "" Then Continue For

                            Dim AM_ As String = dgvStudentsPerRoom.Item(col, rw_).Value
                            Dim subject_ As String = dgvStudentsPerRoom.Item(col + 4, rw_).Value
                            Dim subjects_ As String = ""
                            If subject_.Contains(" | ") Then ' if more than 1 students take the exams
                                Dim spl As String() = subject_.Split(New String() {" | "},
                                                 StringSplitOptions.RemoveEmptyEntries)
                                subjects_ = spl(0)
                            Else
                                subjects_ = subject_
                            End If

                            If IsNothing(AMs) Then
                                ReDim AMs(0)
                            Else
                                ' ReDim Preserve with the old length as the new upper bound grows
                                ' the array by one, so the new slot is always the last index.
                                ReDim Preserve AMs(AMs.Length)
                            End If
                            AMs(AMs.Length - 1) = AM_

                            Dim q6 = From all In tb
                                     Where all("AM") = AM_ AndAlso
                                           all("ExamsSubject") = subjects_
                                     Select all("Supervisor")
                                     Distinct

                            ' Students with no stored supervisor neither confirm nor break the
                            ' agreement.
                            If q6.Count > 0 Then
                                If Supervisor = "" Then
                                    Supervisor = q6(0)
                                ElseIf Supervisor <> q6(0) Then
                                    Supervisor = ""
                                    Exit For
                                End If
                            End If
                        Next

                        'Reset supervisors when the are in 2 different rooms
                        If Supervisor <> "" Then
                            'search if tb has 2+ different rooms with the same supervisor
                            Dim c = 0
                            ' If the chosen supervisor is also stored for any student outside this
                            ' block, they belong to another room as well, so the value is dropped.
                            Dim q8 = From all In tb
                                     Where all("Supervisor").ToString() = Supervisor AndAlso
                                           Not AMs.Contains(all("AM").ToString())
                                     Select all
                            Dim c_q8_EQ_0 As Boolean = (q8.Count = 0)
                            If Not c_q8_EQ_0 Then
                                'q8.Count > 0 means that there are more rooms with this supervisor
                                Supervisor = ""
                            End If
                        End If
                    End If
                End If 'End New approach

                'set in tblExams_Students Room Supervisor
                If subject.Contains(" | ") Then
                    ' Each part of a combined subject has its own row, so each gets the same room
                    ' and supervisor. Single quotes are doubled in every value.
                    For Each subj As String In Split(subject, " | ")
                        Dim sqlUpdate = "UPDATE tblExams_Students " &
                                    "SET ExamRoom= '" & Replace(room, "'", "''") & "', Supervisor='" & Replace(Supervisor, "'", "''") &
                                    "' WHERE AM = '" & Replace(AM, "'", "''") & "' AND ExamsSubject = '" & Replace(subj, "'", "''") & "'"
                        RunSqlAccessR(sqlUpdate, -10, 0)
                    Next
                Else
                    Dim sqlUpdate = "UPDATE tblExams_Students " &
                                "SET ExamRoom= '" & Replace(room, "'", "''") & "', Supervisor='" & Replace(Supervisor, "'", "''") &
                                "' WHERE AM = '" & Replace(AM, "'", "''") & "' AND ExamsSubject = '" & Replace(subject, "'", "''") & "'"
                    RunSqlAccessR(sqlUpdate, -10, 0)
                End If

            Next

            ' The extra-room row whose room matches the one tb lists for this supervisor, a
            ' pre-save value, is renamed to the block's room.
            If Supervisor <> "" Then
                'set in tblExams_ExtraRooms Extra Shift Room 1 if exists
                Dim q_ As String = (From all In tb
                                    Where all("Supervisor").ToString() = Supervisor
                                    Select all("ExamRoom")).FirstOrDefault()
                Dim sqlUpdate = "UPDATE tblExams_ExtraRooms " &
                                    "SET ExamRoom = '" & Replace(room, "'", "''") &
                                    "' WHERE ExamDate='" & d.ToString("yyyy/MM/dd") &
                                    "' And StartTime Like '" & t.ToString("HH:mm") & "%'" &
                                    " And ExamRoom='" & Replace(q_, "'", "''") & "' "

                RunSqlAccessR(sqlUpdate, -10, 0)

            End If

        Next

        ' A second refresh lets the changes loop below find students by the rooms just written.
        CopyTabletblExams_Students_()
        CopyTabletblExams_TimeTable_()
        CopyTabletblExams_ExtraRooms_()

        'Change supervisors in all classes 
        'which are Members in ExamRoomChanges
        If Not ExamRoomChanges Is Nothing Then
            ' Each entry maps an old room name (key) to its new name (value).
            For Each kvp As KeyValuePair(Of String, String) In ExamRoomChanges
                Dim oldRoom As String = kvp.Key
                Dim newRoom As String = kvp.Value

                ' The supervisor comes from the pre-save snapshot, so it is the one the old room
                ' had before this save; it stays empty when the snapshot has no entry.
                Dim q_ = From starting In q3
                         Where starting.ExamRoom = oldRoom AndAlso
                                    starting.ExamDate = d AndAlso
                                    starting.StartTime = t
                         Select startingSupervisor = starting.Supervisor

                Dim list As List(Of Object) = q_.ToList

                Dim Supervisor As String = ""
                If list.Count > 0 Then
                    Supervisor = list(0)
                End If

                'tblExams_Students
                Dim q6 = From tt In tblExams_TimeTable_
                         Join st In tblExams_Students_
                               On tt("ExamsSubject") Equals st("ExamsSubject")
                         Where tt("ExamDate") = d AndAlso
                               tt("StartTime") = t AndAlso
                               st("ExamRoom") = oldRoom
                         Order By tt("ExamDate"), tt("StartTime"), st("ExamRoom")
                         Select st("tblExams_StudentsID")

                ' These are the IDs of students now saved under the old room name, read from the
                ' refreshed tables; each gets the old room's supervisor.
                Dim q7 As List(Of Object) = q6.Distinct().ToList

                For Each cmn As String In q7
                    Dim sqlUpdate = "UPDATE tblExams_Students " &
                                "SET Supervisor= '" & Replace(Supervisor, "'", "''") & "' WHERE tblExams_StudentsID = " & cmn

                    RunSqlAccessR(sqlUpdate, -10, 0)
                Next
                'tblExams_ExtraRooms
                Dim q_8 = From starting In q13
                          Where starting.ExamRoom = oldRoom AndAlso
                                    starting.ExamDate = d AndAlso
                                    starting.StartTime = t
                          Select starting.tblExams_ExtraRoomsID

                ' Extra rooms that the pre-save snapshot listed under the old room are renamed to
                ' the new room by their IDs.
                For Each cmn As String In q_8
                    Dim sql = "UPDATE tblExams_ExtraRooms " &
                                "SET ExamRoom= '" & Replace(newRoom, "'", "''") & "' WHERE tblExams_ExtraRoomsID = " & cmn
                    RunSqlAccessR(sql, -10, 0)
                Next

                Dim i As Integer = 0
            Next

            ' Clearing the map stops the same renames from being replayed on the next save.
            ExamRoomChanges.Clear()
        End If


        'Save the Changes on  updating / inserting / deleting records  
        dgvStudentsPerRoom.DataSource.AcceptChanges()

        ' Once all writes are done, the facility colours are redrawn and both change flags are
        ' reset, so the grids count as saved.
        AddColorToFacilities()
        dgvRoomsForExams_Changed = False
        dgvRooms_Changed = False
        Label3.Text = "Η ανάθεση αιθουσών έγινε από αποθήκευση"
        MsgBox("Οι αλλαγές αποθηκεύτηκαν με επιτυχία", MsgBoxStyle.Information, "Αποθήκευση")
        ' The cursor is reset only after the confirmation box is closed.
        Cursor = Cursors.Default

    End Sub


End Class
