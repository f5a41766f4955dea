' Records and removes punishment assignments for an offence as rows in Absence_Delay, and prints
' parent letters for selected offences. SavePun starts at a clicked cell of the week grid,
' replaces any earlier rows for the offence, then walks period by period over weekdays. It inserts
' one row for each period that has a matching timetable lesson. Selecting a punishment loads the
' date of an existing assignment into dtpFrom and enables deletion, which removes every row for
' that offence id. Printing gathers the selected offence ids, resets page counters and sets up an
' A4 document that is either printed or previewed.
Imports System.Drawing.Printing

Partial Public Class frmOffence_Assign
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Doubles single quotes so the text can sit inside a quoted SQL literal; Nothing becomes an
    ''' empty string.
    ''' </summary>
    Private Shared Function QuoteSqlText(ByVal value As String) As String
        If value Is Nothing Then Return String.Empty
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' NoOfPeriods is how many lessons to record, starting from the given week-grid cell; with
    ''' firstDay False the confirmation and deletion are skipped, so rows already stored for the
    ''' offence are kept and new ones are added.
    ''' </summary>
    Private Sub SavePun(ByVal NoOfPeriods As Integer, ByVal ColumnIndex As Integer, ByVal RowIndex As Integer, Optional ByVal showSaveCompleteMessage As Boolean = True, Optional ByVal firstDay As Boolean = True)
        Dim sql As String
        Dim tableOFA As DataTable
        Dim tblOffences_StudentsID As Integer
        Me.Cursor = Cursors.WaitCursor
        Dim MousePos As System.Drawing.Point = dgvWeek.PointToClient(Control.MousePosition)
        ' A header index of -1 or an empty cell skips all database work, but colors, the optional
        ' success message and the cursor reset still run below.
        If ColumnIndex <> -1 And RowIndex <> -1 Then
            If Not IsDBNull(dgvWeek.Item(ColumnIndex, RowIndex).Value) Then
                ' The offence id comes from the current punishments row, not from the clicked week
                ' cell.
                tblOffences_StudentsID = dgvPunishments.CurrentRow.Cells("tblOffences_StudentsID").Value

                If firstDay = True Then
                    ' When rows already exist the user must confirm; answering No leaves them
                    ' untouched and returns before any refresh.
                    sql = "SELECT * FROM Absence_Delay WHERE tblOffences_StudentsID =" & tblOffences_StudentsID
                    tableOFA = RunSqlAccessR(sql, -10, 0)
                    If tableOFA.Rows.Count > 0 Then
                        If MessageBox.Show("Έχετε ήδη γίνει εκχώρηση για την συγκεκριμένη καταγγελία." & vbCrLf & "Θέλετε σίγουρα να τροποποιήσετε την εκχώρηση;", "Τροποποίηση εκχώρησης", MessageBoxButtons.YesNo, MessageBoxIcon.Information, defaultButton:=MessageBoxDefaultButton.Button2, options:=MessageBoxOptions.ServiceNotification, displayHelpButton:=False) = DialogResult.No Then
                            Me.Cursor = Cursors.Default
                            MessageBox.Show("Η εκχώρηση ακυρώθηκε", "Ακύρωση εκχώρησης", MessageBoxButtons.OK, MessageBoxIcon.Information, defaultButton:=MessageBoxDefaultButton.Button2, options:=MessageBoxOptions.ServiceNotification, displayHelpButton:=False)
                            Exit Sub
                        End If
                    End If
                    '----- αν πατηθεί το ΟΚ συνεχίζεται η εκχώρηση
                    sql = "DELETE FROM Absence_Delay WHERE tblOffences_StudentsID =" & tblOffences_StudentsID
                    ' Deleting before inserting makes a save replace the offence's assignment
                    ' rather than add to it.
                    RunSqlAccessR(sql, -10, 0)
                End If

                'Παράμετρος Ημερομηνία
                Dim para_column As Date = CDate(dgvWeek.Item(ColumnIndex, RowIndex).OwningColumn.Name.Split(" ")(2))
                Dim emptyPeriods As Integer = 0

                Do While NoOfPeriods > 0
                    Dim para_StudentID As Integer = dgvStudents.CurrentRow.Cells("StudentID").Value
                    ' Grid rows are zero-based while TimeTable periods start at 1, so row 0 is
                    ' Period 1.
                    Dim para_row As Integer = RowIndex + 1
                    ' In a custom format "/" is the current culture's date separator, so the
                    ' stored text follows that setting.
                    Dim para_date As String = para_column.ToString("yyyy/MM/dd")
                    Dim para_DayName As String = GetDayNameByDate(para_column)
                    'Παράμετρος Τάξη
                    Dim para_Class As String
                    ' The class value is matched against the last AM_Length characters of each
                    ' student's AM.
                    para_Class = dgvStudents.CurrentRow.Cells("AM").Value

                    ' Finds the lesson for this day and period whose TmSynd is either a choice of
                    ' any student in the class or the Class of such a student.
                    sql = "SELECT [Subject],[TmSynd] FROM [TimeTable] WHERE Day='" & QuoteSqlText(para_DayName) & "' AND Period=" & para_row & " AND TmSynd IN (SELECT [Choice] FROM [StudentChoices] WHERE StudentID IN (SELECT [StudentID] FROM [Students] WHERE RIGHT(AM," & AM_Length & ")='" & QuoteSqlText(para_Class) & "') UNION SELECT [Class] FROM [Students] WHERE RIGHT(AM," & AM_Length & ")='" & QuoteSqlText(para_Class) & "')"
                    tableOFA = RunSqlAccessR(sql, -10, 0)
                    '^^^^^^^^^στην περίπτωση μαθητών που έχυν διαφορετικές οργανωτικές ομάδες ^^^^^^^^^^
                    If tableOFA.Rows.Count > 1 Then
                        sql = "SELECT [Subject],[TmSynd] FROM [TimeTable] WHERE Day='" & QuoteSqlText(para_DayName) & "' AND Period=" & para_row & " AND TmSynd IN (SELECT [Choice] FROM [StudentChoices] WHERE StudentID IN (SELECT [StudentID] FROM [Students] WHERE LEN(AM)>" & AM_Length & " AND RIGHT(AM," & AM_Length & ")='" & QuoteSqlText(para_Class) & "') UNION SELECT [Class] FROM [Students] WHERE LEN(AM)>" & AM_Length & " AND RIGHT(AM," & AM_Length & ")='" & QuoteSqlText(para_Class) & "')"
                        tableOFA = RunSqlAccessR(sql, -10, 0)
                        ' If the narrower query finds nothing, the broad query is run again, so
                        ' its first row is used.
                        If tableOFA.Rows.Count = 0 Then
                            sql = "SELECT [Subject],[TmSynd] FROM [TimeTable] WHERE Day='" & QuoteSqlText(para_DayName) & "' AND Period=" & para_row & " AND TmSynd IN (SELECT [Choice] FROM [StudentChoices] WHERE StudentID IN (SELECT [StudentID] FROM [Students] WHERE RIGHT(AM," & AM_Length & ")='" & QuoteSqlText(para_Class) & "') UNION SELECT [Class] FROM [Students] WHERE RIGHT(AM," & AM_Length & ")='" & QuoteSqlText(para_Class) & "')"
                            tableOFA = RunSqlAccessR(sql, -10, 0)
                        End If
                    End If
                    '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^

                    If tableOFA.Rows.Count > 0 Then
                        ' Only the first returned lesson is recorded for the period.
                        Dim para_Subject As String = CType(tableOFA.Rows(0).Item("Subject"), String)
                        Dim para_TmSynd As String = CType(tableOFA.Rows(0).Item("TmSynd"), String)

                        Dim para_suspended_home As Integer = 1
                        If chkSuspended_home.Checked = False Then
                            para_suspended_home = 0
                        End If

                        ' Each row is marked Suspended = 1 with the other flags 0 and the current
                        ' TeacherName; text fields are quoted, numbers and the date are joined in
                        ' directly.
                        sql = "INSERT INTO Absence_Delay
           (StudentID
           ,AbDate
           ,TmSynd
           ,Subject
           ,Period
           ,Teacher
           ,Delay
           ,ExcusePermit
           ,Uniform
           ,Disturb
           ,GoneToActivity
            ,Suspended
            ,Suspended_home
            ,tblOffences_StudentsID)
     VALUES
           (" & para_StudentID & "
           ,'" & para_date & "'
           ,'" & QuoteSqlText(para_TmSynd) & "'
           ,'" & QuoteSqlText(para_Subject) & "'
           ," & para_row & "
           ,'" & QuoteSqlText(TeacherName) & "'
           ," & 0 & "
           ," & 0 & "
           ," & 0 & "
           ," & 0 & "
           ," & 0 & "
           ," & 1 & "
           ," & para_suspended_home & "
           ," & tblOffences_StudentsID & ")"
                        RunSqlAccessR(sql, -10, 0)
                        ' A period counts toward NoOfPeriods only when a lesson was found for it.
                        ' Empty periods are passed over and the walk moves on until enough lessons
                        ' are recorded, or until a whole week of periods in a row has no lesson.
                        NoOfPeriods -= 1
                        emptyPeriods = 0
                    Else
                        emptyPeriods += 1
                        ' 5 * 8 is five weekdays of eight periods; after 40 empty periods in a row
                        ' the loop ends even if fewer lessons than asked were recorded.
                        If emptyPeriods >= 5 * 8 Then Exit Do
                    End If
                    'ελέγχω αν βρέθηκαν άλλα πεδία πολλαπλών ωρών ίδιου μαθήματος
                    RowIndex += 1
                    ' Rows 0 to 7 are the eight periods of a day; after row 7 the walk moves to
                    ' row 0 of the next weekday, e.g. Friday row 7 becomes Monday row 0.
                    If RowIndex > 7 Then
                        RowIndex = 0
                        para_column = para_column.AddDays(1)
                        Do While para_column.DayOfWeek = DayOfWeek.Saturday Or para_column.DayOfWeek = DayOfWeek.Sunday
                            para_column = para_column.AddDays(1)
                        Loop
                    End If
                Loop
            End If
        End If
        ' Colors are refreshed after every call, including one where nothing was saved.
        SetColorsToClasses()
        SetColorsToStudents()
        SetColorsToPunishments()
        ' The message appears whenever requested, even if the walk recorded no rows.
        If showSaveCompleteMessage Then MessageBox.Show("Η αποθήκευση ολοκληρώθηκε με επιτυχία", "Αποθήκευση εκχώρησης", MessageBoxButtons.OK, MessageBoxIcon.Information, defaultButton:=MessageBoxDefaultButton.Button2, options:=MessageBoxOptions.ServiceNotification, displayHelpButton:=False)
        Me.Cursor = Cursors.Default
        RestoreOriginalColor()
    End Sub

    ''' <summary>
    ''' Resets chkNonConsecutiveDays, positions dtpFrom on the first stored assignment date or, when
    ''' none exists, on the server's current date, then redraws the week.
    ''' </summary>
    Private Sub dgvPunishments_SelectionChanged(sender As Object, e As EventArgs) Handles dgvPunishments.SelectionChanged
        Dim sql As String
        Dim table As DataTable
        Me.Cursor = Cursors.WaitCursor
        chkNonConsecutiveDays.Checked = False
        'Βρίσκω για την επιλεγμένη παράβαση -ένα μονάδικο αν προϋπάρχει εκχώρηση με το tblOffences_StudentsID
        'και φτιάχνω το dtpFrom ανάλογα
        If Not IsDBNull(dgvPunishments.CurrentRow) AndAlso Not IsNothing(dgvPunishments.CurrentRow) Then
            Dim tblOffences_StudentsID As Integer = dgvPunishments.CurrentRow.Cells("tblOffences_StudentsID").Value
            sql = "SELECT * FROM [Absence_Delay] WHERE tblOffences_StudentsID=" & tblOffences_StudentsID
            table = RunSqlAccessR(sql, -10, 0)
            Dim mydate As DateTime = GetDateTimeFromSQLServer()
            If table.Rows.Count > 0 Then
                ' With several stored rows, the date of the first row the query returns is used.
                mydate = CDate(table.Rows(0).Item("AbDate"))
                cmdDelete.Enabled = True
            Else
                cmdDelete.Enabled = False
            End If
            ' Setting dtpFrom before ShowWeek lets the redrawn week use the new date.
            dtpFrom.Value = mydate
        Else
            cmdDelete.Enabled = False
        End If
        ShowWeek()
        RestoreOriginalColor()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' After confirmation, deletes every Absence_Delay row of the current offence, then refreshes
    ''' colors and the week view and clears the non-consecutive option.
    ''' </summary>
    Private Sub cmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click
        Dim sql As String
        Dim tblOffences_StudentsID As Integer
        tblOffences_StudentsID = dgvPunishments.CurrentRow.Cells("tblOffences_StudentsID").Value
        If MessageBox.Show("Θέλετε σίγουρα να διαγράψετε την εκχώρηση;", "Διαγραφή εκχώρησης", MessageBoxButtons.YesNo, MessageBoxIcon.Information, defaultButton:=MessageBoxDefaultButton.Button2, options:=MessageBoxOptions.ServiceNotification, displayHelpButton:=False) = DialogResult.No Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        sql = "DELETE FROM Absence_Delay WHERE tblOffences_StudentsID =" & tblOffences_StudentsID
        RunSqlAccessR(sql, -10, 0)
        SetColorsToClasses()
        SetColorsToStudents()
        SetColorsToPunishments()
        ShowWeek()
        chkNonConsecutiveDays.Checked = False
        MessageBox.Show("Η διαγραφή ολοκληρώθηκε με επιτυχία", "Διαγραφή εκχώρησης", MessageBoxButtons.OK, MessageBoxIcon.Information, defaultButton:=MessageBoxDefaultButton.Button2, options:=MessageBoxOptions.ServiceNotification, displayHelpButton:=False)
    End Sub

    Private Sub cmdPrint_Click(sender As Object, e As EventArgs) Handles cmdPrint.Click
        ' Stores the print mode in a form field before printing starts.
        PrintOptions = 1
        StartPrint()
    End Sub

    Private Sub StartPrint()
        Me.Cursor = Cursors.WaitCursor
        ' A new list is made on each call so ids from an earlier print do not carry over; every
        ' selected row is added, not only the current one.
        listtblOffences_StudentsID_toPrint = New List(Of Integer)
        If Not IsDBNull(dgvPunishments.CurrentRow) AndAlso Not IsNothing(dgvPunishments.CurrentRow) Then
            For Each row In dgvPunishments.SelectedRows
                listtblOffences_StudentsID_toPrint.Add(row.Cells("tblOffences_StudentsID").Value)
            Next
        End If

        ' With no selected rows nothing is printed and only a notice is shown.
        If listtblOffences_StudentsID_toPrint.Count = 0 Then
            MessageBox.Show("Δεν έχετε επιλέξει παράπτωμα.", "Ακύρωση Εκτύπωσης", MessageBoxButtons.OK, MessageBoxIcon.Information, defaultButton:=MessageBoxDefaultButton.Button1)
        Else
            'Προβολή προ εκτύπωσης
            PrintParentInformativeLetter()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Public Sub PrintParentInformativeLetter()
        'Προβολή προ εκτύπωσης
        PageNo = 1
        LastRec = 0
        LastRec2 = 0
        Dim pdoc2 As PrintDocument
        pdoc2 = New PrintDocument
        ' A fresh document is made on each call, so the page handler is attached once per
        ' document.
        AddHandler pdoc2.PrintPage, AddressOf PrintDocument2_PrintPage

        Dim dlg As New PrintDialog
        Dim rslt As DialogResult

        ' Takes the first A4 size the printer lists; if none is listed, the printer's default size
        ' stays.
        For i = 0 To pdoc2.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If pdoc2.DefaultPageSettings.PrinterSettings.PaperSizes.Item(i).Kind = System.Drawing.Printing.PaperKind.A4 Then
                pdoc2.DefaultPageSettings.PaperSize = pdoc2.DefaultPageSettings.PrinterSettings.PaperSizes.Item(i)
                Exit For
            End If
        Next

        ' Margins are in hundredths of an inch, so 54 is about 13.7 mm and 80 about 20.3 mm.
        pdoc2.DefaultPageSettings.Margins.Left = 54
        pdoc2.DefaultPageSettings.Margins.Right = 54
        pdoc2.DefaultPageSettings.Margins.Top = 50
        pdoc2.DefaultPageSettings.Margins.Bottom = 80

        dlg.Document = pdoc2
        rslt = dlg.ShowDialog()
        ' OK prints straight away; cancelling or closing the dialog opens the print preview
        ' instead.
        If rslt = DialogResult.OK Then
            pdoc2.Print()
        Else
            Dim ppvw As PrintPreviewDialog
            ppvw = New PrintPreviewDialog
            ppvw.Document = pdoc2
            ppvw.ShowDialog()
        End If

    End Sub

End Class
