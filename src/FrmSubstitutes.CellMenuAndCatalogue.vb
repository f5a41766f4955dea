' Handles the cell context menu and several controls of the substitutes form. A clicked menu
' item's text is split into lines, and its first line decides what happens: text one covering
' teacher, text every name in the absence grid, or store a new room or covering teacher. A new
' value is written to the database, the grid and the in-memory table copies. Text sending reads
' the default provider from tblSMS and dispatches on its position in SMS_Providers, so that table
' and the array must agree. The other handlers save a per-user limit, refill grids, and collect
' distinct values for PrintStudentCatalogue.
Partial Public Class FrmSubstitutes
    Inherits System.Windows.Forms.Form

    Private Sub MnuCell_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles mnuCell.ItemClicked
        Dim sqlstr As String
        Dim DTab As DataTable
        Dim mnuArray = Split(e.ClickedItem.Text, vbCrLf)
        ' The menu is hidden first so it does not stay open behind the confirmation dialogs that
        ' follow.
        mnuCell.Hide()

        'ΑΠΟΣΤΟΛΗ μηνυματος προς συγκεκριμενο καθηγητη (καλυπτης)
        If mnuArray(0) = "Αποστολή μηνύματος προς:" Then
            If MsgBox("Σίγουρα θέλετε να προχωρήσετε με την αποστολή μηνύματος;", vbYesNo + vbInformation, "Αποστολή Μηνύματος") = vbYes Then
                Dim sqlText As String
                sqlText = "SELECT smsProviderName FROM tblSMS Where smsProviderDefault=1"
                ' Every query in this file goes through RunSqlAccessR with -10, 0. Here only the
                ' first row flagged as default is used, and an empty result ends the handler
                ' before any sending or grid update.
                DTab = RunSqlAccessR(sqlText, -10, 0)

                'Error message when no provider is set by the admin. Therefore, the default has been deleted. Normally this should not happen.
                If DTab.Rows.Count = 0 Then
                    MsgBox("Δεν έχει ρυθμιστεί παροχέας αποστολής μηνυμάτων. παρακαλώ επικοινωνήστε με το διαχειριστή του συστήματος." & vbCrLf & "Το μήνυμα δεν έχει σταλεί.", vbYesNo + vbInformation, "Αποτυχία αποστολής μηνύματος")
                    Exit Sub
                End If

                Dim SMS_Provider As String = DTab.Rows(0).Item("smsProviderName")
                Dim MessagePart As String = ""
                ' The body starts at index 3 and each line gets its own vbCrLf. For example, lines
                ' {"Send to:", "Name", "x", "Hello", "Bye"} give "Hello" + CRLF + "Bye" + CRLF.
                For u = 3 To mnuArray.Length - 1
                    MessagePart = MessagePart & mnuArray(u) & vbCrLf
                Next
                Dim TName As String = mnuArray(1)

                Dim Choice = 4
                ' GetTelephone returns a string that the Contains("") test below treats as "no
                ' phone" when it is empty. Choice is passed unchanged to both the lookup and the
                ' sender.
                Dim NumbersToSms As String() = {GetTelephone(mnuArray(1), Choice)}
                If Not NumbersToSms.Contains("") Then
                    Select Case SMS_Provider
                        Case SMS_Providers(0)
                            ' In this single-recipient path the last two arguments are both False,
                            ' and no failure flag is read afterwards. The bulk branch below passes
                            ' True and a Failed variable instead.
                            SendSMSCyta(NumbersToSms, MessagePart, Choice, False, False)
                        Case SMS_Providers(1)
                            SendSMSmicrosms(NumbersToSms, MessagePart, Choice, False, False)
                        Case SMS_Providers(2)
                            SendSMSeasysmscy(NumbersToSms, MessagePart, Choice, False, False)
                        Case SMS_Providers(3)
                            SendSMSgtDigital(NumbersToSms, MessagePart, Choice, False, False)
                        Case SMS_Providers(4)
                            SendSMSWebSMS(NumbersToSms, MessagePart, Choice, False, False)
                        Case SMS_Providers(5)
                            SendSMSsendmesms(NumbersToSms, MessagePart, Choice, False, False)
                        Case Else
                            ' A provider name that matches none of the six array entries ends the
                            ' whole handler, so the grid update and refill further down are also
                            ' skipped.
                            MsgBox("Δεν έχει ρυθμιστεί παροχέας αποστολής μηνυμάτων. παρακαλώ επικοινωνήστε με το διαχειριστή του συστήματος." & vbCrLf & "Το μήνυμα δεν έχει σταλεί.", vbYesNo + vbInformation, "Αποτυχία αποστολής μηνύματος")
                            Exit Sub
                    End Select

                    mnuCell.Close()
                    MsgBox("Τέλος Αποστολής μηνύματος.", vbInformation, "Αποστολή SMS")

                    'Re-set new dates to display
                    autoUpdatemaxDateToViewSubstitutes()

                Else
                    MsgBox("Το μήνυμα προς: " & TName & " δεν στάληκε. Δεν υπάρχει τηλέφωνο.", vbInformation, "Δεν στάληκε το μήνυμα")
                End If
            End If
        End If

        'ΑΠΟΣΤΟΛΗ μηνυματος προς όλους τους Αναπληρωτές (Καλυπτες)
        If mnuArray(0) = "Ενημέρωση με SMS όλων των Αναπληρωτών" Then
            If MsgBox("Σίγουρα θέλετε να προχωρήσετε με την αποστολή μηνύματος;", vbYesNo + vbInformation, "Αποστολή Μηνύματος") = vbYes Then
                Dim sqlText As String
                sqlText = "SELECT smsProviderName FROM tblSMS Where smsProviderDefault=1"

                DTab = RunSqlAccessR(sqlText, -10, 0)

                'Error message when no provider is set by the admin. Therefore, the default has been deleted. Normally this should not happen.
                If DTab.Rows.Count = 0 Then
                    MsgBox("Δεν έχει ρυθμιστεί παροχέας αποστολής μηνυμάτων. παρακαλώ επικοινωνήστε με το διαχειριστή του συστήματος." & vbCrLf & "Το μήνυμα δεν έχει σταλεί.", vbYesNo + vbInformation, "Αποτυχία αποστολής μηνύματος")
                    Exit Sub
                End If

                Dim SMS_Provider As String = DTab.Rows(0).Item("smsProviderName")

                ' Every cell of every dgvAbscent row is visited. The grid stores each entry as a
                ' block of three rows: the name sits on the row with RowIndex Mod 3 = 0, the class
                ' is read from RowIndex + 1 and the room from RowIndex + 2 in the same column.
                For Each row As DataGridViewRow In dgvAbscent.Rows
                    For Each cell As DataGridViewCell In row.Cells
                        If cell.RowIndex Mod 3 = 0 Then 'If cell belongs to a row with Name of Exo_BD
                            If Not IsDBNull(cell.Value) Then
                                ' Cells equal to Sub_ExoBD, and empty cells, produce no message.
                                If cell.Value <> Sub_ExoBD Then
                                    If cell.Value <> "" Then
                                        Dim MessagePart As String = ""
                                        ' Plain names get a cover message. A name with extra words
                                        ' that contains " Αντί" gets an attendance message if it
                                        ' also contains "(Παρουσίες)", and a timetable-change
                                        ' message otherwise. The period line always uses the
                                        ' column header text.
                                        If NameContainsExtraWords(cell.Value.ToString) = False Then
                                            MessagePart = MessagePart & DateTimePicker1.Value.ToString("dddd, dd MMM").ToUpper & vbCrLf
                                            MessagePart = MessagePart & "ΑΝΑΠΛΗΡΩΣΗ:" & vbCrLf
                                            MessagePart = MessagePart & "ΠΕΡΙΟΔΟΣ: " & dgvAbscent(cell.ColumnIndex, cell.RowIndex).OwningColumn.HeaderText & vbCrLf
                                            MessagePart += "ΤΜΗΜΑ:    " & dgvAbscent(cell.ColumnIndex, cell.RowIndex + 1).Value & vbCrLf
                                            MessagePart += "ΑΙΘΟΥΣΑ:  " & dgvAbscent(cell.ColumnIndex, cell.RowIndex + 2).Value
                                        Else
                                            If cell.Value.ToString.Contains(" Αντί") Then
                                                If cell.Value.ToString.Contains("(Παρουσίες)") Then
                                                    MessagePart = MessagePart & DateTimePicker1.Value.ToString("dddd, dd MMM").ToUpper & vbCrLf
                                                    MessagePart = MessagePart & "ΠΑΡΟΥΣΙΕΣ:" & vbCrLf
                                                    MessagePart = MessagePart & "ΠΕΡΙΟΔΟΣ: " & dgvAbscent(cell.ColumnIndex, cell.RowIndex).OwningColumn.HeaderText & vbCrLf
                                                    MessagePart += "ΤΜΗΜΑ:    " & dgvAbscent(cell.ColumnIndex, cell.RowIndex + 1).Value & vbCrLf
                                                    MessagePart += "ΑΙΘΟΥΣΑ:  " & dgvAbscent(cell.ColumnIndex, cell.RowIndex + 2).Value
                                                Else
                                                    MessagePart = MessagePart & DateTimePicker1.Value.ToString("dddd, dd MMM").ToUpper & vbCrLf
                                                    MessagePart = MessagePart & "ΑΛΛΑΓΗ ΠΡΟΓΡΑΜΜΑΤΟΣ:" & vbCrLf
                                                    ' The text after "Αντί" is appended to the header.
                                                    ' For a cell "Name Αντί 3" under header "5", Split
                                                    ' yields " 3", so the line reads "ΠΕΡΙΟΔΟΣ: 5 Αντί
                                                    ' 3".
                                                    MessagePart = MessagePart & "ΠΕΡΙΟΔΟΣ: " & dgvAbscent(cell.ColumnIndex, cell.RowIndex).OwningColumn.HeaderText & " Αντί" & Split(dgvAbscent(cell.ColumnIndex, cell.RowIndex).Value, "Αντί")(1) & vbCrLf
                                                    MessagePart += "ΤΜΗΜΑ:    " & dgvAbscent(cell.ColumnIndex, cell.RowIndex + 1).Value & vbCrLf
                                                    MessagePart += "ΑΙΘΟΥΣΑ:  " & dgvAbscent(cell.ColumnIndex, cell.RowIndex + 2).Value
                                                End If
                                            End If
                                        End If
                                        Dim Choice = 4
                                        ' The recipient is looked up by the cell text before "
                                        ' Αντί". For example, "Name Αντί 3" gives "Name", and a
                                        ' value without " Αντί" is used whole.
                                        Dim NumbersToSms As String() = {GetTelephone(Split(dgvAbscent(cell.ColumnIndex, cell.RowIndex).Value, " Αντί")(0), Choice)}
                                        If Not NumbersToSms.Contains("") Then
                                            ' Failed is handed to the sender and tested after the
                                            ' call. A True value only produces a message box for
                                            ' this recipient, and the loop carries on with the
                                            ' next cell.
                                            Dim Failed As Boolean = False
                                            Select Case SMS_Provider
                                                Case SMS_Providers(0)
                                                    SendSMSCyta(NumbersToSms, MessagePart, Choice, True, Failed)
                                                Case SMS_Providers(1)
                                                    SendSMSmicrosms(NumbersToSms, MessagePart, Choice, True, Failed)
                                                Case SMS_Providers(2)
                                                    SendSMSeasysmscy(NumbersToSms, MessagePart, Choice, True, Failed)
                                                Case SMS_Providers(3)
                                                    SendSMSgtDigital(NumbersToSms, MessagePart, Choice, True, Failed)
                                                Case SMS_Providers(4)
                                                    SendSMSWebSMS(NumbersToSms, MessagePart, Choice, True, Failed)
                                                Case SMS_Providers(5)
                                                    SendSMSsendmesms(NumbersToSms, MessagePart, Choice, True, Failed)
                                                Case Else
                                                    MsgBox("Δεν έχει ρυθμιστεί παροχέας αποστολής μηνυμάτων. παρακαλώ επικοινωνήστε με το διαχειριστή του συστήματος." & vbCrLf & "Το μήνυμα δεν έχει σταλεί.", vbYesNo + vbInformation, "Αποτυχία αποστολής μηνύματος")
                                                    ' Exiting here happens mid-loop: recipients already
                                                    ' reached have been sent their messages, later ones
                                                    ' are not, and the closing message and refill are
                                                    ' skipped.
                                                    Exit Sub
                                            End Select
                                            If Failed = True Then
                                                MsgBox("Το μήνυμα προς: " & Split(dgvAbscent(cell.ColumnIndex, cell.RowIndex).Value, " Αντί")(0) & " δεν στάληκε λόγω σφάλματος.", vbInformation, "Δεν στάληκε το μήνυμα")
                                            End If

                                        Else
                                            MsgBox("Το μήνυμα προς: " & Split(dgvAbscent(cell.ColumnIndex, cell.RowIndex).Value, " Αντί")(0) & " δεν στάληκε. Δεν υπάρχει τηλέφωνο.", vbInformation, "Δεν στάληκε το μήνυμα")
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next

                mnuCell.Close()
                MsgBox("Τέλος Αποστολής μηνυμάτων.", vbInformation, "Αποστολή SMS")

                'Re-set new dates to display
                autoUpdatemaxDateToViewSubstitutes()
            End If
        End If

        'Αλλαγή του καλυπτη
        'Lists of teachers (Exo_BD) Variables
        Dim listOfAllExo_BD As List(Of Object)
        Dim listOfAllExo_BD2 As List(Of Object)
        Dim Exo_BD As String

        'Lists of Teachers name
        Dim listOfAllTeachers As List(Of Object)
        Dim AnaplTeach As String

        'NAME CHANGE: Extract All unique room Codes into a list that will be used to decide on what to do upon clicking a replacement case
        listOfAllExo_BD = (From TimeTable In TimeTable_ Where TimeTable("Room") <> "" Order By TimeTable("Room") Select TimeTable("Room")).Distinct().ToList()
        ' A clicked value found in either the timetable's non-blank rooms or tblExtraRooms_ counts
        ' as a room change.
        listOfAllExo_BD2 = (From tblExtraRooms In tblExtraRooms_ Order By tblExtraRooms("RoomCode") Select tblExtraRooms("RoomCode")).Distinct().ToList()

        Exo_BD = ""
        ' This strips a " Αντί..." suffix. InStr is 1-based, so subtracting 2 also drops the space
        ' before the word. For "B12 Αντί 4", InStr gives 5, and Left keeps 3 characters, "B12".
        If InStr(mnuArray(0), "Αντί") > 0 Then
            Exo_BD = Strings.Left(mnuArray(0), InStr(mnuArray(0), "Αντί") - 2)
        Else
            Exo_BD = mnuArray(0)
        End If

        'Update table, dgv, array
        If listOfAllExo_BD.Contains(Exo_BD) Or listOfAllExo_BD2.Contains(Exo_BD) Then
            'UPDATE Table AbscentTeachers
            sqlstr = "UPDATE AbscentTeachers SET r" & mnuColumnIndex & "='" & Replace(mnuArray(0), "'", "''") & "' WHERE FullName ='" & Replace(AbTeacher, "'", "''") & "' AND CONVERT(VARCHAR(10),AbDate,111) ='" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "'"
            RunSqlAccessR(sqlstr, -10, 0)
            UpdateLastDateTimeSaved()

            'Update dgvAbscent
            RemoveHandler dgvAbscent.CellValueChanged, AddressOf Me.DgvAbscent_CellValueChanged
            ' Detaching the handler around this assignment keeps DgvAbscent_CellValueChanged from
            ' running for a change the code makes itself.
            dgvAbscent(mnuColumnIndex, mnuRowIndex).Value = mnuArray(0)
            AddHandler dgvAbscent.CellValueChanged, AddressOf Me.DgvAbscent_CellValueChanged

            'Update mdCopyTablesToPublicVar.AbscentTeachers_ (fast retrieve table)
            Dim SelectStr As String = "AbDate='" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "' AND FullName='" & Replace(AbTeacher, "'", "''") & "'"
            Dim array() As Data.DataRow = AbscentTeachers_.Select(SelectStr)
            For Each row As Data.DataRow In array
                row("r" & mnuColumnIndex) = mnuArray(0)
            Next row
        End If

        'CALIPTIS CHANGE: Extract All teachers' names into a list that will be used to decide on what to do upon clicking a replacement case
        listOfAllTeachers = (From TimeTable In TimeTable_ Select TimeTable("TeacherName")).Distinct().ToList()

        AnaplTeach = ""
        If InStr(mnuArray(0), "Αντί") > 0 Then
            AnaplTeach = Strings.Left(mnuArray(0), InStr(mnuArray(0), "Αντί") - 2)
        Else
            AnaplTeach = mnuArray(0)
        End If

        'Update table, dgv, array
        If listOfAllTeachers.Contains(AnaplTeach) Then
            'UPDATE Table
            sqlstr = "UPDATE Substitutes SET FullName='" & Replace(mnuArray(0), "'", "''") & "' WHERE SubToWho ='" & Replace(AbTeacher, "'", "''") & "' AND CONVERT(VARCHAR(10),dte,111) ='" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "' AND Period =" & mnuColumnIndex
            RunSqlAccessR(sqlstr, -10, 0)
            UpdateLastDateTimeSaved()

            'Update dgvAbscent
            RemoveHandler dgvAbscent.CellValueChanged, AddressOf Me.DgvAbscent_CellValueChanged
            dgvAbscent(mnuColumnIndex, mnuRowIndex).Value = mnuArray(0)
            AddHandler dgvAbscent.CellValueChanged, AddressOf Me.DgvAbscent_CellValueChanged

            'Update mdCopyTablesToPublicVar.Substitutes_ (fast retrieve table)
            Dim SelectStr As String = "SubToWho='" & Replace(AbTeacher, "'", "''") & "' AND dte='" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "' AND Period =" & mnuColumnIndex
            ' The Substitutes_ copy is updated with the same filter, so the in-memory data matches
            ' the row just written.
            Dim array() As Data.DataRow = Substitutes_.Select(SelectStr)
            For Each row As Data.DataRow In array
                row("FullName") = mnuArray(0)
            Next row
        End If
        FilldgvAbscent()
    End Sub

    Private Sub DudMaxOut_SelectedItemChanged(sender As Object, e As EventArgs) Handles dudMaxOut.SelectedItemChanged
        ' Work is done only when the text is numeric and the form is visible, so changes made
        ' while the form is hidden are not saved. Val converts the text, e.g. "12" gives 12.
        If IsNumeric(dudMaxOut.Text) And Me.Visible = True Then
            Dim sqlstr As String = "SELECT count(*) AS Count FROM tblUserPreferences WHERE UserID ='" & CurrentUserID & "'"
            Dim DTab As DataTable = RunSqlAccessR(sqlstr, -10, 0)
            ' The count decides between insert and update, so each user ends up with a single
            ' preference row written by this handler.
            If (DTab.Rows(0).Item("Count")) = 0 Then
                sqlstr = "INSERT INTO tblUserPreferences ( UserID, MaxStudentsToLeaveOut) VALUES (" & CurrentUserID & ", " & Val(dudMaxOut.Text) & ");"
                RunSqlAccessR(sqlstr, -10, 0)
            Else
                sqlstr = "UPDATE tblUserPreferences SET MaxStudentsToLeaveOut = " & Val(dudMaxOut.Text) & " WHERE (UserID=" & CurrentUserID & ");"
                RunSqlAccessR(sqlstr, -10, 0)
            End If
        End If
    End Sub

    Private Sub FilldgvCoChanges()
        ' CalculateMultipleReplacements supplies the rows. Selection is cleared and columns are
        ' sized before AddColourCodesToReplacements runs on the bound grid.
        Dim DTab As DataTable = CalculateMultipleReplacements()
        dgvCoChanges.DataSource = DTab
        dgvCoChanges.ClearSelection()
        dgvCoChanges.AutoResizeColumns()
        AddColourCodesToReplacements()
    End Sub

    Private Sub RbClasses_CheckedChanged(sender As Object, e As EventArgs) Handles rbClasses.CheckedChanged
        ' CheckedChanged fires both when the button is checked and when it is unchecked. The test
        ' limits the refill to the option that has just become selected.
        If rbClasses.Checked = True Then
            FilldgvTeachersWithClasses()
        End If
    End Sub

    Private Sub RbTeachers_CheckedChanged(sender As Object, e As EventArgs) Handles rbTeachers.CheckedChanged
        If rbTeachers.Checked = True Then
            ' As with rbClasses, only the newly checked option triggers its grid fill.
            FilldgvTeachersWithTeachers()
        End If
    End Sub

    ''' <summary>
    ''' Type 1 reads eight columns for the date. Type 2 reads one column, p7 when NoOfPer is 7 and
    ''' p8 otherwise. Type 3 goes through Substitutes. Each path collects distinct non-empty values
    ''' and passes them to PrintStudentCatalogue, and any other type value does nothing.
    ''' </summary>
    Private Sub mnuPrintStudentCatalogue(type As Integer)
        'PrintStudent Catalogue Functionality

        Dim sqlText As String = ""
        Dim DTab As DataTable
        Dim Slct_Date As DateTime = DateTimePicker1.Value
        Dim StudentPartitionList As New List(Of String)

        If type = 1 Then
            sqlText = "SELECT p1, p2, p3, p4, p5, p6, p7, p8 FROM AbscentTeachers WHERE AbDate='" & Slct_Date.ToString("yyyy/MM/dd") & "'"
        End If
        If type = 2 Then
            If NoOfPer = 7 Then
                sqlText = "SELECT p7 FROM AbscentTeachers WHERE AbDate='" & Slct_Date.ToString("yyyy/MM/dd") & "'"
            Else
                sqlText = "SELECT p8 FROM AbscentTeachers WHERE AbDate='" & Slct_Date.ToString("yyyy/MM/dd") & "'"
            End If
        End If
        ' Only types 1 and 2 set sqlText, so this block and the type 3 block never both run for
        ' one call.
        If sqlText <> "" Then
            DTab = RunSqlAccessR(sqlText, -10, 0)
            For Each row As DataRow In DTab.Rows
                For Each col As DataColumn In DTab.Columns
                    If row(col) <> "" Then
                        ' Contains keeps the list distinct across all rows and columns. For
                        ' example, values A, B, A give [A, B].
                        If Not StudentPartitionList.Contains(row(col)) Then
                            StudentPartitionList.Add(row(col))
                        End If
                    End If
                Next col
            Next row
            PrintStudentCatalogue(StudentPartitionList)
        End If

        'type 3 is to print student catalogue for exo_bd which are not in dgvAbscent
        If type = 3 Then
            ' For type 3, the periods where Sub_ExoBD covers someone on the date are found first.
            ' Then, for each one, the absent teacher's column for that period is read.
            sqlText = "SELECT Period, SubToWho FROM Substitutes WHERE dte='" & Slct_Date.ToString("yyyy/MM/dd") & "' AND FullName='" & Replace(Sub_ExoBD, "'", "''") & "'"
            DTab = RunSqlAccessR(sqlText, -10, 0)

            For Each row As DataRow In DTab.Rows
                ' The column name is built from the stored period number and aliased as p, so the
                ' inner loop reads it by one fixed name whatever the period.
                sqlText = "SELECT p" & row("Period").ToString & " AS p FROM AbscentTeachers WHERE AbDate='" & Slct_Date.ToString("yyyy/MM/dd") & "' AND FullName='" & Replace(row("SubToWho").ToString, "'", "''") & "'"
                Dim DTab2 As DataTable = RunSqlAccessR(sqlText, -10, 0)
                For Each tRow As DataRow In DTab2.Rows
                    If tRow("p").ToString <> "" Then
                        If Not StudentPartitionList.Contains(tRow("p").ToString) Then
                            StudentPartitionList.Add(tRow("p").ToString)
                        End If
                    End If
                Next
            Next row
            ' The list is printed once after all periods are gathered, even when it is empty.
            PrintStudentCatalogue(StudentPartitionList)
        End If
    End Sub
End Class
