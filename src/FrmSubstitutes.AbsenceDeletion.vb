Partial Public Class FrmSubstitutes
    Inherits System.Windows.Forms.Form

    Private Sub DgvAbscent_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvAbscent.CellDoubleClick
        Cursor = Cursors.WaitCursor
        ''Για να σβήσω ένα τυχαίο σημείο 
        DeleteAbsentTeacher(e.ColumnIndex, e.RowIndex)

        ''Άν διέγραψα μια απουσία ανα περίοδο τότε τσεκάρω αν έχει απομείνει και άλλη απουσία ο εκπαιδευτικός και εάν όχι σβήνω και την Ολοήμερη απουσία 
        If e.ColumnIndex <> 0 AndAlso e.RowIndex <> -1 Then
            Dim IsEmptyrow As Boolean = True
            ' Columns 1 to NoOfPer are the periods. One non-empty cell is enough to keep the
            ' whole-day entry.
            For Col As Integer = 1 To NoOfPer
                If IsDBNull(dgvAbscent.Item(Col, e.RowIndex).Value) = False AndAlso dgvAbscent.Item(Col, e.RowIndex).Value <> "" Then
                    IsEmptyrow = False : Exit For
                End If
            Next Col
            ' With no periods left, the whole-day entry and all its substitutions are removed as
            ' well.
            If IsEmptyrow = True Then DeleteAbsentTeacher(0, e.RowIndex)
        End If

        ''Σβήνω και τα πρόγραμα του εκπαιδευτικού  
        dgvDayProg.DataSource = Nothing
        lblTeacherName.Text = ""
        FilldgvCoChanges()
        Cursor = Cursors.Default
    End Sub

    Private Sub DeleteAbsentTeacher(ColumnIndex As Integer, RowIndex As Integer)
        Dim period As Integer = ColumnIndex
        ' RowIndex -1 is the header row.
        If RowIndex = -1 Then Exit Sub

        If period = 0 Then   ''Για την Ολοήμερη απουσία 
            If IsDBNull(dgvAbscent.Item(period, RowIndex).Value) = True Then Exit Sub
            Dim FullName As String = dgvAbscent.Item(period, RowIndex).Value
            ' The "/" here is the current culture's date separator. Every filter in this method
            ' uses this one string, so the database rows and the DataTable rows are matched with
            ' the same text.
            Dim dte As String = DateTimePicker1.Value.ToString("yyyy/MM/dd")

            ' Substitutions are deleted before the absence itself. Both the SQL and the DataTable
            ' filters double any single quote in the name.
            Dim commandt As String = "DELETE FROM Substitutes WHERE dte='" & dte & "' AND SubToWho='" & Replace(FullName, "'", "''") & "';"
            RunSqlAccessR(commandt, -10, 0)   ''Σβήνει όλες τις αντικαταστάσεις απο τον εκπαιδευτικό ΟΛΟΗΜΕΡΗ απουσία 
            UpdateLastDateTimeSaved()
            Dim rowFilter As String = "dte='" & dte & "' AND SubToWho='" & Replace(FullName, "'", "''") & "'"
            ' Select returns an array, so removing rows from Rows inside the loop does not disturb
            ' the enumeration.
            Dim foundRows() As DataRow = Substitutes_.Select(rowFilter)  ''Σβήνω απο τον Προσωρινό Πίνακα των αντικαταστάσεων τον εκπαιδευτικό 
            For Each row In foundRows
                Substitutes_.Rows.Remove(row)
            Next row

            ''Σβήνει τον Απόντα Εκπαιδευτικό 
            commandt = "DELETE FROM AbscentTeachers WHERE FullName='" & Replace(FullName, "'", "''") & "' AND AbDate='" & dte & "';"
            RunSqlAccessR(commandt, -10, 0)  ''Σβήνω απο την Βάση δεδομένων τον εκπαιδευτικό  
            UpdateLastDateTimeSaved()
            rowFilter = "FullName='" & Replace(FullName, "'", "''") & "' AND AbDate='" & dte & "'"
            foundRows = AbscentTeachers_.Select(rowFilter)  ''Σβήνω απο τον Προσωρινό Πίνακα των απόντων τον εκπαιδευτικό 
            For Each row In foundRows
                AbscentTeachers_.Rows.Remove(row)
            Next row

            ''Σβήνω από το πίνακα των απόντων εκπαιδευτικών 
            FilldgvAbscent()

            ' Stops here, so the period branches below never run for column 0.
            Exit Sub
        End If

        ''Εδώ σβήνω τις περιόδους
        If RowIndex < dgvAbscent.RowCount - 1 And RowIndex Mod 3 = 0 Then

            ' DBNull becomes "" in the grid, so the next line compares strings.
            If IsDBNull(dgvAbscent.Item(period, RowIndex + 1).Value) Then dgvAbscent.Item(period, RowIndex + 1).Value = ""
            If dgvAbscent.Item(period, RowIndex + 1).Value <> "" Then
                If IsDBNull(dgvAbscent.Item(0, RowIndex + 1).Value) = False AndAlso dgvAbscent.Item(0, RowIndex + 1).Value <> "" Then
                    ' Sub_ExoBD is written only to the grid, never to the database.
                    dgvAbscent.Item(period, RowIndex).Value = Sub_ExoBD
                    ''Βάζει το χρώμα στο κελί που αντικαταστάθηκε 
                    FilldgvP_RandAddColorCodes(period, RowIndex)
                End If
            End If
        End If

        ' The row with Mod 3 = 1 holds the absent teacher's name in column 0. The row below it
        ' takes the room, as the writes further down show.
        If RowIndex < dgvAbscent.RowCount - 1 And RowIndex Mod 3 = 1 Then
            ''Θα κάνει οριζόντια ολίσθηση εάν η απουσία ανήκει σε Αναπληρωτή ή έχει διαγράψει την απουσία ο αναπληρωτής.
            If IsDBNull(dgvAbscent.Item(period, RowIndex + 1).Value) Then dgvAbscent.Item(period, RowIndex + 1).Value = ""

            If dgvAbscent.Item(period, RowIndex + 1).Value <> "" Then

                ' Goes ahead only when the name cell holds a non-empty name; a DBNull name does
                ' not pass.
                If IsDBNull(dgvAbscent.Item(0, RowIndex).Value) = False AndAlso dgvAbscent.Item(0, RowIndex).Value <> "" Then
                    ''Βάζει τον κενό τον Εκπαιδευτικό που πήγε διαγραφή  
                    dgvAbscent.Item(period, RowIndex - 1).Value = ""
                    ' Detached so the grid writes below do not raise DgvAbscent_CellValueChanged;
                    ' it is reattached further down, and later edits go unhandled if that is
                    ' skipped.
                    RemoveHandler dgvAbscent.CellValueChanged, AddressOf DgvAbscent_CellValueChanged

                    Dim absentTeacher As String = dgvAbscent.Item(0, RowIndex).Value
                    Dim dte As String = DateTimePicker1.Value.ToString("yyyy/MM/dd")

                    ' Column names are built from the period; for example, period = 3 clears p3 and
                    ' r3.
                    Dim commandt As String = "UPDATE AbscentTeachers SET p" & period & "='', r" & period & "='' WHERE AbDate='" & dte & "' AND FullName='" & Replace(absentTeacher, "'", "''") & "';"
                    RunSqlAccessR(commandt, -10, 0)
                    UpdateLastDateTimeSaved()
                    Dim rowFilter As String = "AbDate='" & dte & "' AND FullName='" & Replace(absentTeacher, "'", "''") & "'"
                    ' The same filter updates the cached AbscentTeachers_ rows, so they match the
                    ' database without a reload.
                    Dim foundRows() As DataRow = AbscentTeachers_.Select(rowFilter)
                    For Each row As DataRow In foundRows
                        row("p" & period) = ""
                        row("r" & period) = ""
                    Next row

                    dgvAbscent.Item(period, RowIndex).Value = ""        ''Βάζει την κενή τιμή που σβήθηκε η απουσία στο προηγούμενιο κελί , ώστε να γίνει η ολίσθηση 
                    dgvAbscent.Item(period, RowIndex + 1).Value = ""    ''Βάζει την κενή τιμή στο προκάλεσε την ολίσθηση   
                    AddHandler dgvAbscent.CellValueChanged, AddressOf DgvAbscent_CellValueChanged
                    ''Βάζει το χρώμα στο κελί που αντικαταστάθηκε 
                    FilldgvP_RandAddColorCodes(period, RowIndex)
                End If
            Else    ''Αυτό κάνει ολίσθιση για την Αναπληρωτή περίπτωση (ΕΚΤΟΣ ΔΕΔΟΜΕΝΩΝ)
                '''' Θα βάλει κενό στην θέση του Αναπληρωτή , που έκανε ολίσθηση στην θέση που διαγράφτηκε η απουσία 
                Dim absentTeacher As String = dgvAbscent.Item(0, RowIndex).Value
                Dim dte As String = DateTimePicker1.Value.ToString("yyyy/MM/dd")
                Dim DayStr As String = GetDayNameByDate(dte)
                ' Looks up the teacher's timetable entry for this weekday and period; only the
                ' first match, pp(0), is used.
                Dim timeTableRows = TimeTable_.AsEnumerable().Where(Function(v) v("Day") = DayStr And v("Period") = period And v("TeacherName") = absentTeacher)
                Dim pp = timeTableRows.Select(Function(TimeTable) New With {Key .Room = TimeTable("Room"), .TmSynd = TimeTable("TmSynd")})
                ' When no timetable entry matches, nothing is written and the grid is left
                ' unchanged.
                If pp.Count > 0 Then
                    Dim abstm As String = pp(0).TmSynd  ''Ο Αντικαθιστών 
                    Dim tmrm As String = pp(0).Room     ''Η αίθουσα που θα πάει ο Αντικαθιστών στην περίοδο που έκανε ολίσθηση  
                    Dim commandt As String = "UPDATE AbscentTeachers SET p" & period & "='" & Replace(pp(0).TmSynd, "'", "''") & "', r" & period & "='" & Replace(pp(0).Room, "'", "''") & "' WHERE AbDate='" & dte & "' AND FullName='" & Replace(absentTeacher, "'", "''") & "';"
                    RunSqlAccessR(commandt, -10, 0)
                    UpdateLastDateTimeSaved()
                    Dim rowFilter As String = "AbDate='" & dte & "' AND FullName='" & Replace(absentTeacher, "'", "''") & "'"
                    ''Για να βρω και να ενημερώσω απευθείας το ROW που υπάρχει στη DATATABLE  
                    Dim foundRows() As DataRow = AbscentTeachers_.Select(rowFilter)
                    For Each row As DataRow In foundRows
                        row("p" & period) = abstm
                        row("r" & period) = tmrm
                    Next row

                    RemoveHandler dgvAbscent.CellValueChanged, AddressOf DgvAbscent_CellValueChanged
                    ''Βάζει τον Αναπληρωτή που έκανε ολίσθηση πριν
                    dgvAbscent.Item(period, RowIndex - 1).Value = Sub_ExoBD
                    ''Βάζει τον Εκπαιδευτικό που σβήνεται τις απουσίες στην αρχική θέση  
                    dgvAbscent.Item(period, RowIndex).Value = abstm
                    ''Βαζει τον εκπαιδευτικό που αντικαθιστά τώρα στο τοίχο που σβήνεται η απουσία 
                    dgvAbscent.Item(period, RowIndex + 1).Value = tmrm
                    AddHandler dgvAbscent.CellValueChanged, AddressOf DgvAbscent_CellValueChanged
                End If
            End If
        End If
    End Sub

End Class
