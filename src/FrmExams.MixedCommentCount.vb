' Counts how many of a teacher's invigilation duties clash in time, from the start date chosen on
' the form. Rows match when their comment or supervisor text contains the given teacher string.
' Extra-room rows and student exam assignments (joined to the timetable) are each grouped by
' supervisor, date and start time. Groups sharing a date and time are then counted as clashes.
Imports System.Windows
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class FrmExams

    Function CountMixedComments(teacher As String) As Integer

        ' All three tables are loaded in parallel only when the extra-rooms field is empty; later
        ' calls reuse the cached fields.
        If IsNothing(tblExams_ExtraRooms_) Then
            Parallel.Invoke(Sub()
                                tblExams_ExtraRooms_ = RunSqlAccessR("SELECT * FROM tblExams_ExtraRooms")
                            End Sub, Sub()
                                         tblExams_Students_ = RunSqlAccessR("SELECT * FROM tblExams_Students")
                                     End Sub, Sub()
                                                  tblExams_TimeTable_ = RunSqlAccessR("SELECT * FROM tblExams_TimeTable")
                                              End Sub)
        End If

        ' The yyyy/MM/dd format lets the later ordinal string comparison order dates, provided
        ' ExamDate strings use the same format.
        Dim startdate = dtpStartCountDate.Value.ToString("yyyy/MM/dd")
        Dim extraRooms = tblExams_ExtraRooms_.AsEnumerable().ToList()
        Dim students = tblExams_Students_.AsEnumerable().ToList()
        Dim ExamTimeTable = tblExams_TimeTable_.AsEnumerable().ToList()
        ' ExtraSup is inverted so a comment equal to one of its values is replaced by that value's
        ' key; ToDictionary throws if two keys share a value.
        Dim extraSupReversed = ExtraSup.ToDictionary(Function(kvp) kvp.Value, Function(kvp) kvp.Key)

        Dim result = (From er In extraRooms
                      Where er("Comment").ToString().Contains(teacher)
                      Let c = er("Comment").ToString()
                      Let key = If(extraSupReversed.ContainsKey(c), extraSupReversed(c), c)
                      Select ExamRoom = er("ExamRoom").ToString(), Supervisor = er("Supervisor").ToString(), ExamDate = er("ExamDate").ToString(), StartTime = er("StartTime").ToString(), Comment = key).ToList()
        ' Every matching student assignment becomes a duty marked "Ε" at its subject's timetable
        ' date and start time.
        Dim result2 = (From es In students
                       Join ett In ExamTimeTable
                       On es("ExamsSubject") Equals ett("ExamsSubject")
                       Where es("Supervisor").ToString().Contains(teacher)
                       Select ExamRoom = es("ExamRoom").ToString(), Supervisor = es("Supervisor").ToString(), ExamDate = ett("ExamDate").ToString(), StartTime = ett("StartTime").ToString(), Comment = "Ε").ToList()

        Dim groupedItems = (From r In result
                            Group r By r.Supervisor, r.ExamDate, r.StartTime Into grp = Group
                            Select Supervisor, ExamDate, StartTime, Count = grp.Count(),
                                   Comments = grp.Select(Function(x) x.Comment).ToList(), ExamRooms = grp.Select(Function(x) x.ExamRoom).ToList()).ToList()

        Dim groupedItems2 = (From r In result2
                             Group r By r.Supervisor, r.ExamDate, r.StartTime Into grp = Group
                             Select Supervisor, ExamDate, StartTime, Count = grp.Count(),
                                    Comments = grp.Select(Function(x) x.Comment).ToList(), ExamRooms = grp.Select(Function(x) x.ExamRoom).ToList()).ToList()

        ' Groups from the two sources stay separate even for the same supervisor and slot, so such
        ' a pair counts as a clash below.
        Dim resu = groupedItems.Concat(groupedItems2).ToList()

        Dim invigilatorSpots = New HashSet(Of String)(New String() {"Ε", "Δ", "Λ", "Α", "Π"})

        ' Each date and time with cnt qualifying groups adds cnt − 1; for example, three groups at
        ' the same slot add 2.
        Dim conflicts = From r In resu
                        Where invigilatorSpots.Overlaps(r.Comments) AndAlso String.CompareOrdinal(r.ExamDate, startdate) >= 0
                        Group r By r.ExamDate, r.StartTime Into grp = Group
                        Let cnt = grp.Count()
                        Where cnt >= 2
                        Select cnt - 1
        Return conflicts.Sum()
    End Function
End Class
