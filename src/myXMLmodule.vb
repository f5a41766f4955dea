' Loads a timetable from Program.xml into DataTables supplied by the caller, one table per kind of
' record: day definitions, subjects, teachers, classrooms, classes, groups, lessons and cards, and
' in ReadXML also terms, students and student-subject links. ReadXML2 treats the file as flat
' text. It strips quotes and line breaks, finds each section by its opening tag, and cuts out each
' attribute value as the text between one attribute name and the next expected one, so it depends
' on attributes appearing in a fixed order. ReadXML walks the same file with an XmlTextReader,
' matches elements by name and reads attributes in any order. Both methods only append rows, never
' clear a table, expect every column they write to exist already, and remove single quotes from
' stored values.
Imports System.IO
Imports System.Xml
Imports System.Text.RegularExpressions
Module myXMLmodule
    ''' <summary>
    ''' Parses the file by substring search, not as XML. Each section follows the same pattern: find
    ''' the section's opening tag in the full text, limit the work to the text before its closing
    ''' tag, then repeatedly find an element's first attribute and peel off values from left to
    ''' right. Each value is the text up to the next expected attribute name. This method writes no
    ''' terms, students or student-subject rows.
    ''' </summary>
    Public Sub ReadXML2(ByRef dtDays As DataTable, ByRef dtSubjects As DataTable, ByRef dtTeachers As DataTable, ByRef dtClassRooms As DataTable, ByRef dtClasses As DataTable, ByRef dtGroups As DataTable, ByRef dtLessons As DataTable, ByRef dtCards As DataTable)
        ' The whole file is read with the system's default encoding and closed before parsing
        ' begins, so the rest of the method works only on the in-memory string.
        Dim myfile As System.IO.StreamReader = New System.IO.StreamReader("Program.xml", System.Text.Encoding.Default)
        Dim myStr As String = myfile.ReadToEnd
        myfile.Close()
        ' With double quotes, CR-LF pairs and apostrophes removed, each attribute reads as
        ' name=value followed by a space and the next name. An element spread over several lines
        ' becomes one run of text. That is why most extractions below take the characters before
        ' the next attribute name minus one: the dropped character is the separating space.
        myStr = myStr.Replace(Chr(34), "").Replace(vbCrLf, "").Replace("'", "")
        Dim searchText As String

        ' Every section scan restarts from the full text, so the sections may appear in any order
        ' in the file.
        searchText = myStr

        Dim tmp As String
        Dim tmp2 As String
        'Διάβασμα Ημερών'
        tmp = "<daysdefs options="
        ' IndexOf is zero-based and Mid is one-based, so IndexOf + Len(tmp) + 1 is the one-based
        ' position of the first character after the search tag. tmp2 is everything from there to
        ' the end of the file.
        tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
        Dim start = 1
        ' count is the length of the section body, that is, how many characters of tmp2 come
        ' before the closing tag. If the closing tag is absent, count is -1 and the whole section
        ' is skipped.
        Dim count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).IndexOf("</daysdefs>")
        ' After the first pass count always holds a remaining-text length and is never -1, so the
        ' loop ends through Exit While once no further element start is found.
        While count <> -1
            With dtDays
                ' A fresh row is made on each pass. From the second pass on, the tmp2, start and
                ' count left by the previous element select the text after its last value, so each
                ' pass consumes exactly one element.
                Dim newrow As DataRow = .NewRow
                ' On the first pass start is 1 and count ends at the closing tag, so searchText is
                ' just the section body.
                searchText = Mid(tmp2, start, count)
                tmp = "name="
                ' When no further day definition remains, the section ends and the row made on
                ' this pass is discarded without being added.
                If searchText.IndexOf(tmp) = -1 Then
                    Exit While
                End If
                ' tmp2 now starts at the name value and runs to the end of the bounded text; count
                ' records its length so the next Mid can take all of it.
                tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
                start = 1
                count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).Length
                tmp = "short="
                ' Example: with tmp2 = 'Day1 short=D1 days=X/>', IndexOf('short=') is 5, so
                ' Mid(tmp2, 1, 4) gives 'Day1' and leaves out the space before short=.
                newrow("name") = Mid(tmp2, 1, tmp2.IndexOf(tmp) - 1)
                ' Narrowing searchText to tmp2 moves the scan forward to this element's name
                ' value, so the following search finds this element's days= rather than one
                ' further back.
                searchText = Mid(tmp2, start, count)
                tmp = "days="
                tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
                start = 1
                count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).Length
                tmp = "/>"
                ' The days value is everything before the element's closing '/>', with nothing
                ' subtracted. The text after days= becomes the search area for the next day
                ' definition on the next pass.
                newrow("days") = Mid(tmp2, 1, tmp2.IndexOf(tmp))
                dtDays.Rows.Add(newrow)
            End With
        End While
        'Διάβασμα Αντικειμένων'
        searchText = myStr
        ' Subjects use the same scheme: the body runs from after '<subjects options=' to
        ' '</subjects>', and each element starts at '<subject id='.
        tmp = "<subjects options="
        tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
        start = 1
        count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).IndexOf("</subjects>")
        While count <> -1
            With dtSubjects
                Dim newrow As DataRow = .NewRow
                ' On the first pass this is the whole subjects body; on later passes it is the
                ' text after the previous subject's id value.
                searchText = Mid(tmp2, start, count)
                tmp = "<subject id="
                If searchText.IndexOf(tmp) = -1 Then
                    Exit While
                End If
                tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
                start = 1
                count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).Length
                tmp = "name="
                ' The id is everything before name= minus the separating space. For example, tmp2
                ' = 'S1 name=Maths short=M' gives IndexOf('name=') = 3 and Mid(tmp2, 1, 2) = 'S1'.
                newrow("subject id") = Mid(tmp2, 1, tmp2.IndexOf(tmp) - 1)
                searchText = Mid(tmp2, start, count)
                ' searchText begins inside the id value here, so this finds the same "name=" that
                ' ended the id.
                tmp = "name="
                tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
                start = 1
                count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).Length
                tmp = "short="
                ' The name ends only where short= begins, so a name that contains spaces is kept
                ' whole; the following attribute name is what marks its end.
                newrow("name") = Mid(tmp2, 1, tmp2.IndexOf(tmp) - 1)
                dtSubjects.Rows.Add(newrow)
            End With
        End While
        'Διάβασμα Εκπαιδευτικών
        searchText = myStr
        ' Teachers are bounded by '</teachers>' and each one starts at '<teacher id='.
        tmp = "<teachers options="
        tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
        start = 1
        count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).IndexOf("</teachers>")
        While count <> -1
            With dtSubjects
                Dim newrow As DataRow = dtTeachers.NewRow
                searchText = Mid(tmp2, start, count)
                tmp = "<teacher id="
                If searchText.IndexOf(tmp) = -1 Then
                    Exit While
                End If
                tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
                start = 1
                count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).Length
                tmp = "firstname="
                ' The id ends at whichever comes first, firstname= or ' name='. The leading space
                ' in ' name=' stops the search from matching the tail of firstname=, which also
                ' contains 'name='.
                If tmp2.IndexOf(tmp) = -1 OrElse (tmp2.IndexOf(" name=") <> -1 AndAlso tmp2.IndexOf(" name=") < tmp2.IndexOf(tmp)) Then tmp = " name="
                ' With ' name=' as the end marker, IndexOf already points at the separating space,
                ' so nothing is subtracted; with firstname= one character is subtracted for the
                ' space. Example: 'T1 name=...' gives IndexOf 2 and 'T1'; 'T1 firstname=...' gives
                ' IndexOf 3, minus 1, and again 'T1'.
                newrow("teacher id") = Mid(tmp2, 1, tmp2.IndexOf(tmp) - If(tmp = " name=", 0, 1))
                searchText = Mid(tmp2, start, count)
                ' The stored name is always read from ' name=' up to short=, even when firstname=
                ' came first, because the search covers the whole rest of the element.
                tmp = " name="
                tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
                start = 1
                count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).Length
                tmp = "short="
                newrow("name") = Mid(tmp2, 1, tmp2.IndexOf(tmp) - 1)
                dtTeachers.Rows.Add(newrow)
            End With
        End While
        'Διάβασμα Αιθουσών
        searchText = myStr
        ' Classrooms use the same id-then-name extraction as subjects, bounded by '</classrooms>'.
        tmp = "<classrooms options="
        tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
        start = 1
        count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).IndexOf("</classrooms>")
        While count <> -1
            With dtSubjects
                Dim newrow As DataRow = dtClassRooms.NewRow
                searchText = Mid(tmp2, start, count)
                tmp = "<classroom id="
                If searchText.IndexOf(tmp) = -1 Then
                    Exit While
                End If
                tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
                start = 1
                count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).Length
                tmp = "name="
                newrow("classroom id") = Mid(tmp2, 1, tmp2.IndexOf(tmp) - 1)
                searchText = Mid(tmp2, start, count)
                tmp = "name="
                tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
                start = 1
                count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).Length
                tmp = "short="
                newrow("name") = Mid(tmp2, 1, tmp2.IndexOf(tmp) - 1)
                dtClassRooms.Rows.Add(newrow)
            End With
        End While
        'Διάβασμα Τμημάτων
        searchText = myStr
        ' Classes add a third value: after the name, the scan moves on to teacherid= and reads up
        ' to classroomids=.
        tmp = "<classes options="
        tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
        start = 1
        count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).IndexOf("</classes>")
        While count <> -1
            With dtSubjects
                Dim newrow As DataRow = dtClasses.NewRow
                searchText = Mid(tmp2, start, count)
                tmp = "<class id="
                If searchText.IndexOf(tmp) = -1 Then
                    Exit While
                End If
                tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
                start = 1
                count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).Length
                tmp = "name="
                newrow("class id") = Mid(tmp2, 1, tmp2.IndexOf(tmp) - 1)
                searchText = Mid(tmp2, start, count)
                tmp = "name="
                tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
                start = 1
                count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).Length
                tmp = "short="
                newrow("name") = Mid(tmp2, 1, tmp2.IndexOf(tmp) - 1)
                ' searchText restarts from this class's name value, so teacherid= is searched for
                ' only after that point.
                searchText = Mid(tmp2, start, count)
                tmp = "teacherid="
                tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
                start = 1
                count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).Length
                tmp = "classroomids="
                ' This extraction needs classroomids= to be the next attribute after teacherid= in
                ' every class element.
                newrow("teacherid") = Mid(tmp2, 1, tmp2.IndexOf(tmp) - 1)
                dtClasses.Rows.Add(newrow)
            End With
        End While
        'Διάβασμα Υποομάδων
        searchText = myStr
        ' Groups read the id, the name up to classid=, and the entireclass flag up to
        ' divisiontag=.
        tmp = "<groups options="
        tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
        start = 1
        count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).IndexOf("</groups>")
        While count <> -1
            With dtSubjects
                Dim newrow As DataRow = dtGroups.NewRow
                searchText = Mid(tmp2, start, count)
                tmp = "<group id="
                If searchText.IndexOf(tmp) = -1 Then
                    Exit While
                End If
                tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
                start = 1
                count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).Length
                tmp = "name="
                newrow("group id") = Mid(tmp2, 1, tmp2.IndexOf(tmp) - 1)
                searchText = Mid(tmp2, start, count)
                tmp = "name="
                tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
                start = 1
                count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).Length
                tmp = "classid="
                ' The group name ends at classid=, so any attribute placed between name= and
                ' classid= would become part of the stored name.
                newrow("name") = Mid(tmp2, 1, tmp2.IndexOf(tmp) - 1)
                searchText = Mid(tmp2, start, count)
                tmp = "entireclass="
                tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
                start = 1
                count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).Length
                tmp = "divisiontag="
                ' The first = assigns and the second compares. The extracted text is compared with
                ' the number 1, so Visual Basic converts it to a number: '1' stores True, '0'
                ' stores False, and non-numeric text makes the conversion throw.
                newrow("entireclass") = Mid(tmp2, 1, tmp2.IndexOf(tmp) - 1) = 1
                dtGroups.Rows.Add(newrow)
            End With
        End While
        'Διάβασμα Μαθημάτων
        searchText = myStr
        ' Lessons read six values in a fixed attribute order: id, classids, subjectid, teacherids,
        ' classroomids and groupids, each ending at a specific following attribute name.
        tmp = "<lessons options="
        tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
        start = 1
        count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).IndexOf("</lessons>")
        While count <> -1
            With dtSubjects
                Dim newrow As DataRow = dtLessons.NewRow
                searchText = Mid(tmp2, start, count)
                tmp = "<lesson id="
                If searchText.IndexOf(tmp) = -1 Then
                    Exit While
                End If
                tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
                start = 1
                count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).Length
                tmp = "classids="
                ' The id ends at classids=, so classids= must directly follow the id in each
                ' lesson element.
                newrow("lesson id") = Mid(tmp2, 1, tmp2.IndexOf(tmp) - 1)
                searchText = Mid(tmp2, start, count)
                tmp = "classids="
                tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
                start = 1
                count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).Length
                tmp = "subjectid="
                newrow("classids") = Mid(tmp2, 1, tmp2.IndexOf(tmp) - 1)
                searchText = Mid(tmp2, start, count)
                tmp = "subjectid="
                tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
                start = 1
                count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).Length
                tmp = "periodspercard="
                ' subjectid ends at periodspercard=. Any attributes between periodspercard= and
                ' teacherids= are passed over, because the next search jumps straight to
                ' teacherids=.
                newrow("subjectid") = Mid(tmp2, 1, tmp2.IndexOf(tmp) - 1)
                searchText = Mid(tmp2, start, count)
                tmp = "teacherids="
                tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
                start = 1
                count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).Length
                tmp = "classroomids="
                ' teacherids runs up to classroomids=, and classroomids below runs up to
                ' groupids=, so these three must stay adjacent and in this order.
                newrow("teacherids") = Mid(tmp2, 1, tmp2.IndexOf(tmp) - 1)
                searchText = Mid(tmp2, start, count)
                tmp = "classroomids="
                tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
                start = 1
                count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).Length
                tmp = "groupids="
                newrow("classroomids") = Mid(tmp2, 1, tmp2.IndexOf(tmp) - 1)
                searchText = Mid(tmp2, start, count)
                tmp = "groupids="
                tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
                start = 1
                count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).Length
                tmp = "capacity="
                ' groupids runs up to capacity=, so capacity= must follow it in every lesson
                ' element.
                newrow("groupids") = Mid(tmp2, 1, tmp2.IndexOf(tmp) - 1)
                dtLessons.Rows.Add(newrow)
            End With
        End While
        'Διάβασμα Καρτελών
        searchText = myStr
        ' Cards start at '<card lessonid=' and read lessonid, classroomids, period and days, in
        ' that order.
        tmp = "<cards options="
        tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
        start = 1
        count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).IndexOf("</cards>")
        While count <> -1
            With dtSubjects
                Dim newrow As DataRow = dtCards.NewRow
                searchText = Mid(tmp2, start, count)
                tmp = "<card lessonid="
                If searchText.IndexOf(tmp) = -1 Then
                    Exit While
                End If
                tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
                start = 1
                count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).Length
                tmp = "classroomids="
                newrow("card lessonid") = Mid(tmp2, 1, tmp2.IndexOf(tmp) - 1)
                searchText = Mid(tmp2, start, count)
                tmp = "classroomids="
                tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
                start = 1
                count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).Length
                tmp = "period="
                newrow("classroomids") = Mid(tmp2, 1, tmp2.IndexOf(tmp) - 1)
                searchText = Mid(tmp2, start, count)
                tmp = "period="
                tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
                start = 1
                count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).Length
                tmp = "weeks="
                ' period ends at weeks=. The text between weeks= and days= is skipped by the next
                ' search.
                newrow("period") = Mid(tmp2, 1, tmp2.IndexOf(tmp) - 1)
                searchText = Mid(tmp2, start, count)
                tmp = "days="
                tmp2 = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1)
                start = 1
                count = Mid(searchText, searchText.IndexOf(tmp) + Len(tmp) + 1).Length
                tmp = "/>"
                ' As with day definitions, days is taken up to the card's closing '/>', and the
                ' text after days= is where the next card is searched for.
                newrow("days") = Mid(tmp2, 1, tmp2.IndexOf(tmp))
                dtCards.Rows.Add(newrow)
            End With
        End While
    End Sub
    ''' <summary>
    ''' Reads the same file as an XML stream and also fills terms, students and student-subject
    ''' links. Only element nodes are acted on. Each recognised element's attributes are scanned
    ''' once into local strings, and a row is added only if every attribute that element requires
    ''' was found, so incomplete elements are skipped without notice.
    ''' </summary>
    Public Sub ReadXML(ByRef dtDays As DataTable, ByRef dtterms As DataTable, ByRef dtSubjects As DataTable, ByRef dtTeachers As DataTable, ByRef dtClassRooms As DataTable, ByRef dtClasses As DataTable, ByRef dtGroups As DataTable, ByRef dtLessons As DataTable, ByRef dtCards As DataTable, ByRef dtStudents As DataTable, ByRef dtStudentSubject As DataTable)
        ' The relative path is resolved against the process's current directory; it is the same
        ' file that ReadXML2 opens.
        Dim reader As XmlTextReader = New XmlTextReader("Program.xml")
        Try
        ' With no resolver set, references to external resources such as a DTD are not fetched
        ' while reading.
        reader.XmlResolver = Nothing

        ' Read steps through every node in document order. After an element's attributes have been
        ' visited, the next Read moves on to the following node, so the attribute loops below do
        ' not disturb the walk.
        While (reader.Read())
            Select Case reader.NodeType
                Case XmlNodeType.Element  ' The node is an Element.
                    ' Names must match exactly, so container elements such as daysdefs or subjects
                    ' have no case here, and only their child elements produce rows.
                    Select Case reader.Name
                        Case "daysdef"
                            Dim days As String = Nothing
                            Dim dayofweek As String = Nothing
                            ' MoveToNextAttribute moves to each attribute in turn and returns
                            ' False after the last one, so attributes can appear in any order.
                            ' Names this case does not look for are ignored.
                            While reader.MoveToNextAttribute()
                                If reader.Name = "name" Then
                                    days = reader.Value
                                    days = days.Replace("'", "")
                                End If
                                If reader.Name = "days" Then
                                    dayofweek = reader.Value
                                    dayofweek = dayofweek.Replace("'", "")
                                End If
                            End While
                            ' A daysdef lacking either the name or the days attribute adds no row.
                            If Not IsNothing(days) And Not IsNothing(dayofweek) Then
                                Dim dr As DataRow = dtDays.NewRow
                                dr.Item("name") = days
                                dr.Item("days") = dayofweek
                                dtDays.Rows.Add(dr)
                            End If
                        ' termsdef mirrors daysdef and reuses the same local names, but reads the
                        ' terms attribute and writes to the terms table.
                        Case "termsdef"
                            Dim days As String = Nothing
                            Dim dayofweek As String = Nothing
                            While reader.MoveToNextAttribute()
                                If reader.Name = "name" Then
                                    days = reader.Value
                                    days = days.Replace("'", "")
                                End If
                                If reader.Name = "terms" Then
                                    dayofweek = reader.Value
                                    dayofweek = dayofweek.Replace("'", "")
                                End If
                            End While
                            If Not IsNothing(days) And Not IsNothing(dayofweek) Then
                                Dim dr As DataRow = dtterms.NewRow
                                dr.Item("name") = days
                                dr.Item("terms") = dayofweek
                                dtterms.Rows.Add(dr)
                            End If
                        Case "subject"
                            Dim id As String = Nothing
                            Dim names As String = Nothing
                            While reader.MoveToNextAttribute()
                                If reader.Name = "id" Then
                                    id = reader.Value
                                    id = id.Replace("'", "")
                                End If
                                If reader.Name = "name" Then
                                    names = reader.Value
                                    names = names.Replace("'", "")
                                End If
                            End While
                            ' A subject needs both id and name; other attributes such as short are
                            ' read past and dropped.
                            If Not IsNothing(id) And Not IsNothing(names) Then
                                Dim dr As DataRow = dtSubjects.NewRow
                                dr.Item("subject id") = id
                                dr.Item("name") = names
                                dtSubjects.Rows.Add(dr)
                            End If
                        Case "teacher"
                            Dim id As String = Nothing
                            Dim names As String = Nothing
                            While reader.MoveToNextAttribute()
                                If reader.Name = "id" Then
                                    id = reader.Value
                                    id = id.Replace("'", "")
                                End If
                                If reader.Name = "name" Then
                                    names = reader.Value
                                    names = names.Replace("'", "")
                                End If
                            End While
                            If Not IsNothing(id) And Not IsNothing(names) Then
                                Dim dr As DataRow = dtTeachers.NewRow
                                dr.Item("teacher id") = id
                                ' Only the teacher name is trimmed of leading and trailing spaces;
                                ' no other value in this method is trimmed.
                                dr.Item("name") = Trim(names)
                                dtTeachers.Rows.Add(dr)
                            End If
                        Case "classroom"
                            Dim id As String = Nothing
                            Dim names As String = Nothing
                            While reader.MoveToNextAttribute()
                                If reader.Name = "id" Then
                                    id = reader.Value
                                    id = id.Replace("'", "")
                                End If
                                If reader.Name = "name" Then
                                    names = reader.Value
                                    names = names.Replace("'", "")
                                End If
                            End While
                            If Not IsNothing(id) And Not IsNothing(names) Then
                                Dim dr As DataRow = dtClassRooms.NewRow
                                dr.Item("classroom id") = id
                                dr.Item("name") = names
                                dtClassRooms.Rows.Add(dr)
                            End If
                        Case "class"
                            Dim id As String = Nothing
                            Dim names As String = Nothing
                            Dim teacherid As String = Nothing
                            While reader.MoveToNextAttribute()
                                If reader.Name = "id" Then
                                    id = reader.Value
                                    id = id.Replace("'", "")
                                End If
                                If reader.Name = "name" Then
                                    names = reader.Value
                                    names = names.Replace("'", "")
                                End If
                                If reader.Name = "teacherid" Then
                                    teacherid = reader.Value
                                    teacherid = teacherid.Replace("'", "")
                                End If
                            End While
                            ' A class needs id, name and teacherid, so a class element without a
                            ' teacherid attribute is skipped entirely.
                            If Not IsNothing(id) And Not IsNothing(names) And Not IsNothing(teacherid) Then
                                Dim dr As DataRow = dtClasses.NewRow
                                dr.Item("class id") = id
                                dr.Item("name") = names
                                dr.Item("teacherid") = teacherid
                                dtClasses.Rows.Add(dr)
                            End If
                        Case "group"
                            Dim id As String = Nothing
                            Dim groupname As String = Nothing
                            Dim entireclass As String = Nothing
                            While reader.MoveToNextAttribute()
                                If reader.Name = "id" Then
                                    id = reader.Value
                                    id = id.Replace("'", "")
                                End If
                                If reader.Name = "name" Then
                                    groupname = reader.Value
                                    groupname = groupname.Replace("'", "")
                                End If
                                If reader.Name = "entireclass" Then
                                    entireclass = reader.Value
                                    entireclass = entireclass.Replace("'", "")
                                End If
                            End While
                            If Not IsNothing(id) And Not IsNothing(groupname) And Not IsNothing(entireclass) Then
                                Dim dr As DataRow = dtGroups.NewRow
                                dr.Item("group id") = id
                                dr.Item("name") = groupname
                                ' entireclass is compared with 1, which converts the text to a
                                ' number: '1' gives True, '0' gives False, and non-numeric text
                                ' throws. The Finally block below still closes the reader in that
                                ' case.
                                dr.Item("entireclass") = entireclass = 1
                                dtGroups.Rows.Add(dr)
                            End If
                        Case "lesson"
                            Dim id As String = Nothing
                            Dim classids As String = Nothing
                            Dim subjectid As String = Nothing
                            Dim teacherids As String = Nothing
                            Dim classroomids As String = Nothing
                            Dim groupids As String = Nothing
                            Dim seminargroup As String = Nothing
                            While reader.MoveToNextAttribute()
                                If reader.Name = "id" Then
                                    id = reader.Value
                                    id = id.Replace("'", "")
                                End If
                                If reader.Name = "classids" Then
                                    classids = reader.Value
                                    classids = classids.Replace("'", "")
                                End If
                                If reader.Name = "subjectid" Then
                                    subjectid = reader.Value
                                    subjectid = subjectid.Replace("'", "")
                                End If
                                If reader.Name = "teacherids" Then
                                    teacherids = reader.Value
                                    teacherids = teacherids.Replace("'", "")
                                End If
                                If reader.Name = "classroomids" Then
                                    classroomids = reader.Value
                                    classroomids = classroomids.Replace("'", "")
                                End If
                                If reader.Name = "groupids" Then
                                    groupids = reader.Value
                                    groupids = groupids.Replace("'", "")
                                End If
                                If reader.Name = "seminargroup" Then
                                    seminargroup = reader.Value
                                    seminargroup = seminargroup.Replace("'", "")
                                End If
                            End While
                            ' All seven attributes are required, so a lesson that lacks only
                            ' seminargroup adds no row even if the other six are present.
                            If Not IsNothing(id) And Not IsNothing(classids) And Not IsNothing(subjectid) And Not IsNothing(teacherids) And Not IsNothing(classroomids) And Not IsNothing(groupids) And Not IsNothing(seminargroup) Then
                                Dim dr As DataRow = dtLessons.NewRow
                                dr.Item("lesson id") = id
                                dr.Item("classids") = classids
                                dr.Item("subjectid") = subjectid
                                dr.Item("teacherids") = teacherids
                                dr.Item("classroomids") = classroomids
                                dr.Item("groupids") = groupids
                                dr.Item("seminargroup") = seminargroup
                                dtLessons.Rows.Add(dr)
                            End If
                        Case "card"
                            Dim lessonid As String = Nothing
                            Dim classroomids As String = Nothing
                            Dim period As String = Nothing
                            Dim term As String = Nothing
                            Dim days As String = Nothing
                            While reader.MoveToNextAttribute()
                                If reader.Name = "lessonid" Then
                                    lessonid = reader.Value
                                    lessonid = lessonid.Replace("'", "")
                                End If
                                If reader.Name = "classroomids" Then
                                    classroomids = reader.Value
                                    classroomids = classroomids.Replace("'", "")
                                End If
                                If reader.Name = "period" Then
                                    period = reader.Value
                                    period = period.Replace("'", "")
                                End If
                                ' The card's terms attribute is read into term and stored in the
                                ' terms column.
                                If reader.Name = "terms" Then
                                    term = reader.Value
                                    term = term.Replace("'", "")
                                End If
                                If reader.Name = "days" Then
                                    days = reader.Value
                                    days = days.Replace("'", "")
                                End If
                            End While
                            ' A card needs all five attributes, including terms, unlike the text
                            ' scan in ReadXML2, which reads no terms for cards.
                            If Not IsNothing(lessonid) And Not IsNothing(classroomids) And Not IsNothing(period) And Not IsNothing(term) And Not IsNothing(days) Then
                                Dim dr As DataRow = dtCards.NewRow
                                dr.Item("card lessonid") = lessonid
                                dr.Item("classroomids") = classroomids
                                dr.Item("period") = period
                                dr.Item("terms") = term
                                dr.Item("days") = days
                                dtCards.Rows.Add(dr)
                            End If
                        Case "student"
                            Dim id As String = Nothing
                            Dim firstname As String = Nothing
                            Dim lastname As String = Nothing
                            Dim name As String = Nothing
                            Dim classid As String = Nothing
                            Dim email As String = Nothing
                            Dim mobile As String = Nothing
                            Dim number As String = Nothing
                            Dim partner_id As String = Nothing
                            While reader.MoveToNextAttribute()
                                If reader.Name = "id" Then
                                    id = reader.Value
                                    id = id.Replace("'", "")
                                End If
                                If reader.Name = "firstname" Then
                                    firstname = reader.Value
                                    firstname = firstname.Replace("'", "")
                                End If
                                If reader.Name = "lastname" Then
                                    lastname = reader.Value
                                    lastname = lastname.Replace("'", "")
                                End If
                                If reader.Name = "name" Then
                                    name = reader.Value
                                    name = name.Replace("'", "")
                                End If
                                If reader.Name = "classid" Then
                                    classid = reader.Value
                                    classid = classid.Replace("'", "")
                                End If
                                If reader.Name = "email" Then
                                    email = reader.Value
                                    email = email.Replace("'", "")
                                End If
                                If reader.Name = "mobile" Then
                                    mobile = reader.Value
                                    mobile = mobile.Replace("'", "")
                                End If
                                If reader.Name = "number" Then
                                    number = reader.Value
                                    number = number.Replace("'", "")
                                End If
                                If reader.Name = "partner_id" Then
                                    partner_id = reader.Value
                                    partner_id = partner_id.Replace("'", "")
                                End If
                            End While
                            ' A student row is added only when all nine attributes are present;
                            ' each value goes into a column with a student_ prefix.
                            If Not IsNothing(id) And Not IsNothing(firstname) And Not IsNothing(lastname) And Not IsNothing(name) And Not IsNothing(classid) And Not IsNothing(email) And Not IsNothing(mobile) And Not IsNothing(number) And Not IsNothing(partner_id) Then
                                Dim dr As DataRow = dtStudents.NewRow
                                dr.Item("student_id") = id
                                dr.Item("student_firstname") = firstname
                                dr.Item("student_lastname") = lastname
                                dr.Item("student_name") = name
                                dr.Item("student_classid") = classid
                                dr.Item("student_email") = email
                                dr.Item("student_mobile") = mobile
                                dr.Item("student_number") = number
                                dr.Item("student_partner_id") = partner_id
                                dtStudents.Rows.Add(dr)
                            End If
                        Case "studentsubject"
                            Dim subjectid As String = Nothing
                            Dim studentid As String = Nothing
                            Dim seminargroup As String = Nothing
                            Dim importance As String = Nothing
                            Dim alternatefor As String = Nothing
                            While reader.MoveToNextAttribute()
                                If reader.Name = "subjectid" Then
                                    subjectid = reader.Value
                                    subjectid = subjectid.Replace("'", "")
                                End If
                                If reader.Name = "studentid" Then
                                    studentid = reader.Value
                                    studentid = studentid.Replace("'", "")
                                End If
                                If reader.Name = "seminargroup" Then
                                    seminargroup = reader.Value
                                    seminargroup = seminargroup.Replace("'", "")
                                End If
                                If reader.Name = "importance" Then
                                    importance = reader.Value
                                    importance = importance.Replace("'", "")
                                End If
                                If reader.Name = "alternatefor" Then
                                    alternatefor = reader.Value
                                    alternatefor = alternatefor.Replace("'", "")
                                End If
                            End While
                            ' Each studentsubject element becomes one row linking a student id to
                            ' a subject id, and all five attributes are required.
                            If Not IsNothing(subjectid) And Not IsNothing(studentid) And Not IsNothing(seminargroup) And Not IsNothing(importance) And Not IsNothing(alternatefor) Then
                                Dim dr As DataRow = dtStudentSubject.NewRow
                                dr.Item("subjectid") = subjectid
                                dr.Item("studentid") = studentid
                                dr.Item("seminargroup") = seminargroup
                                dr.Item("importance") = importance
                                dr.Item("alternatefor") = alternatefor
                                dtStudentSubject.Rows.Add(dr)
                            End If
                    End Select

                ' Text and end-tag nodes match these cases but do nothing, so element content
                ' never reaches any table.
                Case XmlNodeType.Text

                Case XmlNodeType.EndElement

            End Select
        End While
        Finally
            ' Closing in Finally releases the file even when a malformed document or a failed row
            ' add throws; with no Catch, the exception still reaches the caller.
            reader.Close()
        End Try

    End Sub
End Module
