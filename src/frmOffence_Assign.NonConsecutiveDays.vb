' Assigns a suspension measured in days over up to two separate weekday ranges (part 1 and part 2)
' instead of one continuous block, and also holds a few print and flag handlers. The day total is
' parsed from the punishment text of the current dgvPunishments row and shown in lblTotalDays. The
' date-picker handler keeps both ranges on weekdays and moves their ends until their combined
' weekday count equals that total, enabling the save button only then. Saving walks each checked
' range day by day, matches every weekday to a dgvWeek column named "day name - dd/MM/yyyy" and
' calls SavePun for it.
Partial Public Class frmOffence_Assign
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Recursively walks the whole tree and checks and scrolls to every leaf below the root level
    ''' whose text matches, not just the first one; the result is True if any match was found at
    ''' this level or deeper.
    ''' </summary>
    Private Function CheckNode(ByVal nodes As TreeNodeCollection, ByVal NodeToCheckText As String, Optional ByVal FoundNode As Boolean = False) As Boolean
        For Each n As TreeNode In nodes
            If n.Text = NodeToCheckText AndAlso n.Level > 0 AndAlso n.Nodes.Count = 0 Then
                n.Checked = True
                n.EnsureVisible()
                FoundNode = True
            End If
            If CheckNode(n.Nodes, NodeToCheckText, FoundNode) Then FoundNode = True
        Next
        Return FoundNode
    End Function

    Private Sub ChkSuspended_home_CheckedChanged(sender As Object, e As EventArgs) Handles chkSuspended_home.CheckedChanged
        Dim OffID As Integer = CInt(dgvPunishments.CurrentRow.Cells.Item("tblOffences_StudentsID").Value)
        Dim SQL As String
        Dim iSuspended_home As Integer = If(chkSuspended_home.Checked, 1, 0)

        ' Only rows already flagged Suspended=1 for this offence get the 1/0 flag; the handler
        ' also runs when SaveNonConsecutiveDays changes the checkbox from code.
        SQL = "UPDATE Absence_Delay SET Suspended_home=" & iSuspended_home & " WHERE Suspended=1 AND tblOffences_StudentsID = " & OffID
        RunSqlAccessR(SQL, -10, 0)
    End Sub

    Private Sub CmdPrintSecretary_Click(sender As Object, e As EventArgs) Handles cmdPrintSecretary.Click
        If Not IsNothing(dgvPunishments.CurrentRow) Then
            Dim idList As New List(Of Integer)

            ' Every selected row contributes its ID; the current-row test above only guards
            ' against an empty selection.
            For Each row In dgvPunishments.SelectedRows
                idList.Add(row.Cells("tblOffences_StudentsID").Value)
            Next

            PrintOffenceAssignReportForSecretary(idList)
        Else
            MsgBox("Δεν έχετε επιλέξει Παιδαγωγικό Μέτρο." & vbNewLine & "Η εκτύπωση δεν μπορεί να προχωρήσει", vbInformation, "Αδύνατη Εκτύπωση")
        End If
    End Sub

    Private Sub ΕπιστολήςΜόνοΜεΤίτλοΠαραπτώματοςToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ΕπιστολήςΜόνοΜεΤίτλοΠαραπτώματοςToolStripMenuItem.Click
        ' PrintOptions picks the letter variant before printing: 1 for the offence title only, 2
        ' for the version with the offence examination.
        PrintOptions = 1
        StartPrint()
    End Sub

    Private Sub ΕπιστολήςΜεΕξέτασηΠαραπτώματοςToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ΕπιστολήςΜεΕξέτασηΠαραπτώματοςToolStripMenuItem.Click
        PrintOptions = 2
        StartPrint()
    End Sub

    ''' <summary>
    ''' The days8 setting of the first Settings_ row is a ';' separated list of day names; a day
    ''' found in it is saved with 8 hours instead of 7.
    ''' </summary>
    Private Function get8ora() As String()
        Dim ora = From Settings As DataRow In Settings_ Select Settings("days8")
        Return Split(ora(0), ";")
    End Function

    Private Sub SaveNonConsecutiveDays(ByVal iPart As Integer)
        Dim Poini As String
        Dim Amesi As Integer
        Dim stFullDate As DateTime
        Dim stFullDateEnd As DateTime
        Dim DayName As String

        If dgvPunishments.RowCount > 0 Then
            If Not IsNothing(dgvPunishments.CurrentRow) Then
                Poini = dgvPunishments.CurrentRow.Cells("Παιδαγωγικό Μέτρο").Value

                Dim PunOrdererName As String = dgvPunishments.CurrentRow.Cells("Καθηγητής που επέβαλε το Παιδαγωγικό Μέτρο").Value
                If PunOrdererName <> TeacherName And UserPrivilages() >= 4 Then
                    ' Ο ΒΔ που επέβαλε το Παιδαγωγικό Μέτρο δεν είναι ο ίδιος που προσπαθεί να το αναθέσει
                    ' Άρα αυτό σημαίνει ότι είμαι ο ΒΔΑ ή Διευθυντής
                    ' Διότι μόνο ο ΒΔΑ ή Διευθυντής μπορούν να κάνουν ανάθεση Παιδαγωγικού Μέτρου ξεπερνώντας τους περιορισμούς
                    MsgBox("Δεν έχετε επιβάλει εσείς το παιδαγωγικό μέτρο και ΔΕΝ μπορεί προχωρήσει η ανάθεση." & vbNewLine &
                    "Ανάθεση παιδαγωγικού μέτρου μπορεί να κάνει ΜΟΝΟ ο ΒΔ που επέβαλε το παιδαγωγικό μέτρο οι ΒΔΑ και Διευθυντής", vbInformation, "Αδυναμία ανάθεσης Π.Μ.")
                    Exit Sub
                End If

                ' A total of zero means the punishment has no whole suspension days to spread, for
                ' example when it is given in periods.
                Dim TotalDays As Integer = TotalSuspensionDays(Poini)
                If TotalDays = 0 Then
                    MsgBox("Η Αποβολή έχει οριστεί σε περιόδους και όχι σε μέρες." & vbNewLine & "Η ΜΗ συνεχόμενη ανάθεση δεν μπορεί να συνεχίσει.", vbInformation, "Αδυναμία ανάθεσης Π.Μ.")
                    Exit Sub
                End If

                ' These server-time values are placeholders; the Select Case below replaces them
                ' for part 1 or part 2.
                stFullDate = GetDateTimeFromSQLServer()
                stFullDateEnd = GetDateTimeFromSQLServer()
                DayName = GetDayNameByDate(stFullDate)

                Amesi = 0
                Select Case iPart
                    Case 1
                        stFullDate = pt1DtpFrom.Value
                        stFullDateEnd = pt1DtpTo.Value
                    Case 2
                        stFullDate = pt2DtpFrom.Value
                        stFullDateEnd = pt2DtpTo.Value
                        ' Part 2 continues the day numbering after part 1: with a total of 5 and
                        ' part 1 Monday to Wednesday (3 weekdays), part 2 days become days 4 and
                        ' 5, and the loop stops after day 5.
                        Amesi = noOfWeekDaysBetweenTwoDates(pt1DtpFrom.Value, pt1DtpTo.Value)
                End Select

                ' Compares calendar dates only, so the time of day held by the pickers does not
                ' decide whether the last day is included.
                While CDate(stFullDate.ToString("dd/MM/yyyy")) <= CDate(stFullDateEnd.ToString("dd/MM/yyyy"))
                    ' DayOfWeek 6 and 0 are Saturday and Sunday; they are skipped and not counted.
                    If stFullDate.DayOfWeek <> 6 And stFullDate.DayOfWeek <> 0 Then
                        Amesi += 1
                        ' Days past the total are dropped, so a range longer than needed is simply
                        ' cut short.
                        If TotalDays < Amesi Then Exit While
                        dtpFrom.Value = stFullDate
                        DayName = GetDayNameByDate(stFullDate)
                        ' A weekday with no matching dgvWeek column is still counted in Amesi but
                        ' nothing is saved for it.
                        Dim ColumnName As String = DayName & " - " & stFullDate.ToString("dd/MM/yyyy")
                        For Each cls As DataGridViewColumn In dgvWeek.Columns
                            If cls.Name = ColumnName Then

                                Dim itemp As String = cls.Name
                                itemp = Split(itemp, " - ")(1)

                                Dim iColumnIndex As Integer = cls.Index
                                Dim iPartSms As Integer = 0
                                Dim HourSpro As Integer = 7

                                Dim days8 As String() = get8ora()
                                If days8.Contains(DayName) Then
                                    HourSpro = 8
                                End If

                                ' The last two arguments are True only for the day whose number
                                ' equals the total and for day number 1 respectively.
                                SavePun(HourSpro, iColumnIndex, iPartSms, Amesi = TotalDays, Amesi = 1)
                                Dim chk As Boolean = False
                                ' Any positive total sets the home-suspension checkbox, which in
                                ' turn triggers its CheckedChanged update.
                                If TotalDays >= 1 Then chk = True
                                chkSuspended_home.Checked = chk

                                Exit For
                            End If
                        Next
                    End If
                    stFullDate = stFullDate.AddDays(1)
                End While

                ' Calls the selection handler directly to reload the grids after saving.
                dgvPunishments_SelectionChanged(Nothing, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Splits the punishment text on ';' and adds the leading number of each suspension part, then
    ''' subtracts it again for parts that are suspended with deferral. Example: "3 μέρες αποβολή;2
    ''' μέρες αποβολή με αναστολή" gives +3, +2, −2 = 3. A part whose number cannot be read (no
    ''' space, non-numeric) is silently skipped by the empty Catch blocks.
    ''' </summary>
    Private Function TotalSuspensionDays(ByVal stPoini As String)
        Dim iTotalDays As Integer = 0
        Dim chTemp As String() = Split(stPoini, ";")
        For Each Poini As String In chTemp
            'Παράδειγμα: 5 μέρα αποβολή με αναστολή
            If Poini.Contains("μέρα αποβολή") Or Poini.Contains("μέρες αποβολή") Then
                Try
                    Dim chDays As Integer = InStr(Poini, " ")
                    Dim iDays As Integer = Strings.Left(Poini, chDays)
                    iTotalDays += iDays
                Catch ex As Exception

                End Try
            End If

            ' Parts that match here also matched the test above, so their days cancel out to zero.
            If Poini.Contains("μέρα αποβολή με αναστολή") Or Poini.Contains("μέρες αποβολή με αναστολή") Then
                Try
                    Dim chDays As Integer = InStr(Poini, " ")
                    Dim iDays As Integer = Strings.Left(Poini, chDays)
                    iTotalDays -= iDays
                    ' σε αυτές τις μέρες όμως ο φοιτητής έρχεται στο σχολείο. Αφαιρείται λοιπόν από τις ημέρες προς διαγραφή
                    ' σκέψου το μέχρι τιμής των 3 μέρων αποβολή. Αν αφαιρέσω τις μέρες με αναστολή, Τότε δεν σβήνει ο φοιτητής για
                    ' τις 3 μέρες αλλά για λιγότερες.
                Catch ex As Exception

                End Try
            End If
        Next
        Return iTotalDays
    End Function

    Private Sub chkNonConsecutiveDays_CheckedChanged(sender As Object, e As EventArgs) Handles chkNonConsecutiveDays.CheckedChanged
        GroupBox1.Enabled = chkNonConsecutiveDays.Checked
        If chkNonConsecutiveDays.Checked Then

            If dgvPunishments.RowCount > 0 Then

                If Not IsDBNull(dgvPunishments.CurrentRow) AndAlso Not IsNothing(dgvPunishments.CurrentRow) Then

                    Dim sPun As String = dgvPunishments.CurrentRow.Cells("Παιδαγωγικό Μέτρο").Value

                    Dim TotalDays As Integer = TotalSuspensionDays(sPun)
                    If TotalDays = 0 Then
                        MsgBox("Η Αποβολή είτε έχει οριστεί σε περιόδους και όχι σε μέρες, είτε είναι με αναστολή." & vbNewLine &
                       "Η ΜΗ συνεχόμενη ανάθεση δεν μπορεί να συνεχίσει.", vbInformation, "Αδυναμία ανάθεσης Π.Μ.")
                        chkNonConsecutiveDays.Checked = False
                        Exit Sub
                    End If

                    ' lblTotalDays holds the target that the date-picker handler reads back and
                    ' compares against.
                    lblTotalDays.Text = TotalDays


                    Dim OffID As Integer = CInt(dgvPunishments.CurrentRow.Cells.Item("tblOffences_StudentsID").Value)
                    Dim SQL As String = "SELECT * FROM [Absence_Delay] WHERE tblOffences_StudentsID=" & OffID


                    ' Existing Absence_Delay rows mean dates were already assigned and are
                    ' reloaded; otherwise checking pt1Cb fires the date handler to set up part 1.
                    Dim dt As DataTable = RunSqlAccessR(SQL, -10, 0)
                    If dt.Rows.Count > 0 Then
                        loadnonconsecutivedates(OffID)
                    Else
                        pt1Cb.Checked = True
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each checked part is saved separately, with dtpFrom first set to that part's start date.
    ''' </summary>
    Private Sub btnSaveNonConsecutive_Click(sender As Object, e As EventArgs) Handles btnSaveNonConsecutive.Click
        If pt1Cb.Checked Then
            dtpFrom.Value = pt1DtpFrom.Value
            SaveNonConsecutiveDays(1)
        End If
        If pt2Cb.Checked Then
            dtpFrom.Value = pt2DtpFrom.Value
            SaveNonConsecutiveDays(2)
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all six controls; every picker value it sets raises ValueChanged again,
    ''' so it re-runs until the dates stop changing.
    ''' </summary>
    Private Sub pt1DtpFrom_ValueChanged(sender As Object, e As EventArgs) Handles pt1DtpFrom.ValueChanged, pt2DtpFrom.ValueChanged, pt1DtpTo.ValueChanged, pt2DtpTo.ValueChanged, pt1Cb.CheckedChanged, pt2Cb.CheckedChanged
        ' Unchecking both parts also unchecks the non-consecutive mode.
        chkNonConsecutiveDays.Checked = pt1Cb.Checked Or pt2Cb.Checked

        ' An end date earlier than its start is moved up to the start.
        If pt1DtpFrom.Value > pt1DtpTo.Value Then
            pt1DtpTo.Value = pt1DtpFrom.Value
        End If
        If pt2DtpFrom.Value > pt2DtpTo.Value Then
            pt2DtpTo.Value = pt2DtpFrom.Value
        End If

        ' A weekend date moves forward one day; a Saturday becomes Sunday and is moved again to
        ' Monday on the re-raised event.
        If pt1DtpFrom.Value.DayOfWeek = 6 Or pt1DtpFrom.Value.DayOfWeek = 0 Then ' απο 6=Σάββατο έως 0=Κυριακή Δεν δουλεύει
            pt1DtpFrom.Value = pt1DtpFrom.Value.AddDays(1)
        End If
        If pt1DtpTo.Value.DayOfWeek = 6 Or pt1DtpTo.Value.DayOfWeek = 0 Then ' απο 6=Σάββατο έως 0=Κυριακή Δεν δουλεύει
            pt1DtpTo.Value = pt1DtpTo.Value.AddDays(1)
        End If
        ' A part 2 start inside part 1 is pushed forward a day at a time through the re-raised
        ' events until it passes part 1's end.
        If (pt2DtpFrom.Value.Date >= pt1DtpFrom.Value.Date And pt2DtpFrom.Value.Date <= pt1DtpTo.Value.Date) Then
            pt2DtpFrom.Value = pt2DtpFrom.Value.AddDays(1)
        End If

        If pt2DtpFrom.Value.DayOfWeek = 6 Or pt2DtpFrom.Value.DayOfWeek = 0 Then ' απο 6=Σάββατο έως 0=Κυριακή Δεν δουλεύει
            pt2DtpFrom.Value = pt2DtpFrom.Value.AddDays(1)
        End If
        If pt2DtpTo.Value.DayOfWeek = 6 Or pt2DtpTo.Value.DayOfWeek = 0 Then ' απο 6=Σάββατο έως 0=Κυριακή Δεν δουλεύει
            pt2DtpTo.Value = pt2DtpTo.Value.AddDays(1)
        End If

        '--------------------------------------------------
        ' Η ημερομηνία στακάροντας π.χ. 3 ημέρες, παίρνει αυτόματα και το Σαββατοκύριακο
        ' Αυτό διορθώνεται εδώ.
        Dim iTotalDiff As Integer
        ' Inclusive weekday count of part 1.
        iTotalDiff = noOfWeekDaysBetweenTwoDates(pt1DtpFrom.Value, pt1DtpTo.Value)

        Dim lblInt As Integer = lblTotalDays.Text
        lblDaysLeft.Text = lblInt - iTotalDiff

        ' Only when pt1Cb itself changed and days remain, the end is pushed out by the missing
        ' days plus one more for each weekend day in the window. Example: total 5, part 1 Monday
        ' to Monday gives 1, so 4 are missing; the window from Monday to Friday has no weekend,
        ' and the end becomes Friday, giving 5 weekdays.
        If sender.name = "pt1Cb" And lblDaysLeft.Text <> "0" Then
            Dim daystoadd As Integer = Val(lblDaysLeft.Text)
            Dim i As Integer = 0
            While i <= daystoadd
                If pt1DtpTo.Value.AddDays(i).DayOfWeek = 6 Or pt1DtpTo.Value.AddDays(i).DayOfWeek = 0 Then
                    ' απο 6=Σάββατο έως 0=Κυριακή Δεν δουλεύει
                    daystoadd += 1
                End If
                i += 1
            End While
            pt1DtpTo.Value = pt1DtpTo.Value.AddDays(daystoadd)
            iTotalDiff = noOfWeekDaysBetweenTwoDates(pt1DtpFrom.Value, pt1DtpTo.Value)
        End If

        '--------------------------------------------------
        Dim iDaysLeft As Integer = lblInt - iTotalDiff
        ' Days still missing enable part 2 and block saving until the totals match.
        If iDaysLeft > 0 Then
            pt2Cb.Enabled = True
            pt2Cb.Checked = True
            pt2DtpFrom.Enabled = True
            pt2DtpTo.Enabled = True

            btnSaveNonConsecutive.Enabled = False
        Else
            pt2Cb.Enabled = False
            pt2Cb.Checked = False

            pt2DtpFrom.Enabled = False
            pt2DtpTo.Enabled = False

            btnSaveNonConsecutive.Enabled = True
            ' Part 1 already exceeds the total, so its end steps back one weekday; the re-raised
            ' event repeats this until the count fits.
            If iDaysLeft < 0 Then
                Dim npt1tDTo As Date = pt1DtpTo.Value.AddDays(-1)
                While npt1tDTo.DayOfWeek = DayOfWeek.Saturday Or npt1tDTo.DayOfWeek = DayOfWeek.Sunday
                    npt1tDTo = npt1tDTo.AddDays(-1)
                End While
                pt1DtpTo.Value = npt1tDTo
            End If
        End If

        ' With part 2 active, its end is nudged one weekday forward or back per pass until both
        ' parts together equal the total, which enables saving.
        If pt2Cb.Checked Then
            iTotalDiff = noOfWeekDaysBetweenTwoDates(pt1DtpFrom.Value, pt1DtpTo.Value)
            iTotalDiff += noOfWeekDaysBetweenTwoDates(pt2DtpFrom.Value, pt2DtpTo.Value)

            iDaysLeft = lblInt - iTotalDiff
            lblDaysLeft.Text = iDaysLeft

            iDaysLeft = lblDaysLeft.Text
            If iDaysLeft > 0 Then
                btnSaveNonConsecutive.Enabled = False
                Dim npt2tDTo As Date = pt2DtpTo.Value.AddDays(1)
                While npt2tDTo.DayOfWeek = DayOfWeek.Saturday Or npt2tDTo.DayOfWeek = DayOfWeek.Sunday
                    npt2tDTo = npt2tDTo.AddDays(1)
                End While
                pt2DtpTo.Value = npt2tDTo
            Else
                btnSaveNonConsecutive.Enabled = True
                If iDaysLeft < 0 Then
                    Dim npt2tDTo As Date = pt2DtpTo.Value.AddDays(-1)
                    While npt2tDTo.DayOfWeek = DayOfWeek.Saturday Or npt2tDTo.DayOfWeek = DayOfWeek.Sunday
                        npt2tDTo = npt2tDTo.AddDays(-1)
                    End While
                    pt2DtpTo.Value = npt2tDTo
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Counts the weekdays from start to end, both included; Friday to Monday gives 2, and a start
    ''' after the end gives 0.
    ''' </summary>
    Public Function noOfWeekDaysBetweenTwoDates(ByVal dtStart As DateTime, ByVal dtEnd As DateTime)
        Dim i As Integer = 0

        While (dtStart.Date <= dtEnd.Date)
            If dtStart.DayOfWeek <> DayOfWeek.Saturday AndAlso dtStart.DayOfWeek <> DayOfWeek.Sunday Then
                i += 1
            End If
            dtStart = dtStart.AddDays(1)
        End While

        Return i
    End Function

    ''' <summary>
    ''' Prints through a new Frmoffense(-1), passing the OffenceID of every selected punishment row
    ''' and the form's StudentID.
    ''' </summary>
    Private Sub btnPrint_Offence_Click(sender As Object, e As EventArgs) Handles btnPrint_Offence.Click
        If Not IsNothing(dgvStudents.CurrentRow) And Not IsNothing(dgvPunishments.CurrentRow) Then
            Dim iStudID As Integer = -1
            Dim iOffenceID As Integer = -1
            Dim off As New Frmoffense(-1)

            Dim selectedRowCount = dgvPunishments.SelectedRows.Count
            If selectedRowCount > 0 Then
                off.OffenceIDsToPrint = New List(Of String)

                For Each Item As DataGridViewRow In dgvPunishments.SelectedRows
                    iOffenceID = Item.Cells("OffenceID").Value
                    ' OffenceIDsToPrint is a List(Of String), so each integer ID is added as its
                    ' text form.
                    off.OffenceIDsToPrint.Add(iOffenceID)
                Next
            End If

            off.StudentIDsToPrint = New List(Of Integer)
            off.StudentIDsToPrint.Add(StudentID)

            off.cbPun_Students.SelectedValue = StudentID
            off.PrintOffence()
        End If

    End Sub
End Class
