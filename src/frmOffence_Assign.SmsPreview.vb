' Builds a Greek SMS telling a student's family which disciplinary measures were imposed for a
' chosen offence, then opens an SMS form pre-filled with that text. The click handler takes the
' offence-student ID from the current grid row and hands it to the preview routine. That routine
' reads the absence rows, the offence assignment, the offence name, the student and a settings
' flag through RunSqlAccessR. It renders the absence dates as a list of full days at home, as one
' from–to range, or as several runs of consecutive dates, using IsConsecutiveDays to choose
' between the last two. GetDetails separately assembles a contact-details text for one
' registration number.
Partial Public Class frmOffence_Assign
    Inherits System.Windows.Forms.Form

#Region "Κώδικας σχετικός με SMS"
    ''' <summary>
    ''' Returns the StringBuilder itself, not a string. Only the first registration row is used. If
    ''' no row matches, the result holds just the residence-address label.
    ''' </summary>
    Private Function GetDetails(ByVal AM As String)
        Dim sql As String
        'Δεδομένα μαθητή
        sql = "SELECT FatherName,MotherName,StMobNo,HomeAddress,PostalCode,TownVillage,HomeLandLine,F_WorkAddress,F_WorkPhone,F_MobPhone,M_WorkAddress,M_WorkPhone,M_MobPhone,DefaultTel,FatherLastName,MotherLastName,GuardianName,GuardianLastName,FatherCommunicationLanguage,MotherCommunicationLanguage,FatherHomeAddress,FatherTownVillage,FatherPostalCode,FatherHomePhone,MotherHomeAddress,MotherTownVillage,MotherPostalCode,MotherHomePhone,FatherLivingStatus,MotherLivingStatus,GuardianProperty,GuardianPhoneNumber FROM tblRegistration_Students WHERE AM='" & Replace(AM, "'", "''") & "'"
        Dim dtRealo As DataTable = RunSqlAccessR(sql)
        'Λοιπά δεδομένα μαθητή
        sql = "SELECT Guardian,ChildKeeper,ContactPerson,ContactNumber,ContactRelationship,StudentHealthProblems,StudentHealthProblems_Contact,PublicHelp_Any,PublicHelp_EEE,Facilities,OtherProblems FROM tblRegistration_OtherInfo WHERE AM='" & Replace(AM, "'", "''") & "'"
        Dim dtOtherInfo As DataTable = RunSqlAccessR(sql)
        Dim msg As New System.Text.StringBuilder

        msg.Append("Διεύθυνση Διαμονής: ")
        If dtRealo.Rows.Count > 0 Then
            '!*** ΜΑΘΗΤΗΣ
            msg.Append(dtRealo.Rows(0)("HomeAddress"))
            msg.Append(", ")
            msg.Append(dtRealo.Rows(0)("PostalCode"))
            msg.Append(", ")
            msg.Append(dtRealo.Rows(0)("TownVillage"))
            msg.Append(". ")
            msg.Append(vbTab)
            '!*** ΣΤΑΘΕΡΟ ΤΗΛΕΦΩΝΟ ΜΑΘ.
            msg.Append("Σταθερό Τηλ.: ")
            ' ToString of a DBNull field gives an empty string, so a null phone is written as " -
            ' " just like an empty one. The address parts above have no such fallback and are
            ' appended as stored.
            If dtRealo.Rows(0)("HomeLandLine").ToString <> "" Then
                msg.Append(dtRealo.Rows(0)("HomeLandLine"))
            Else
                msg.Append(" - ")
            End If
            msg.Append(vbNewLine)
            '!*** ΚΙΝΗΤΟ ΤΗΛΕΦΩΝΟ ΜΑΘ.
            msg.Append(vbTab)
            msg.Append("Κινητό Τηλ. Μαθ.: ")
            If dtRealo.Rows(0)("StMobNo").ToString <> "" Then
                msg.Append(dtRealo.Rows(0)("StMobNo"))
            Else
                msg.Append(" - ")
            End If
            msg.Append(", ")
            '!*** ΚΙΝΗΤΟ ΤΗΛΕΦΩΝΟ ΠΑΤΕΡΑ
            msg.Append(vbTab)
            msg.Append("Κινητό Τηλ. Πατ.: ")
            If dtRealo.Rows(0)("F_MobPhone").ToString <> "" Then
                msg.Append(dtRealo.Rows(0)("F_MobPhone"))
            Else
                msg.Append(" - ")
            End If
            msg.Append(", ")
            '!*** ΚΙΝΗΤΟ ΤΗΛΕΦΩΝΟ ΜΗΤΕΡΑΣ
            msg.Append(vbTab)
            msg.Append("Κινητό Τηλ. Μητ.: ")
            If dtRealo.Rows(0)("M_MobPhone").ToString <> "" Then
                msg.Append(dtRealo.Rows(0)("M_MobPhone"))
            Else
                msg.Append(" - ")
            End If
        End If

        Return msg
    End Function
    ''' <summary>
    ''' The ID starts at -1, which serves as the "nothing selected" marker when the grid has no
    ''' current row.
    ''' </summary>
    Private Sub cmdSMSPreview_Click(sender As Object, e As EventArgs) Handles cmdSMSPreview.Click
        'Λαμβάνουμε το ID του επιλεγμένου παραπτώματος
        Dim tblOffences_StudentsID_toPrint As Integer = -1
        If Not IsDBNull(dgvPunishments.CurrentRow) AndAlso Not IsNothing(dgvPunishments.CurrentRow) Then
            ' The cell value is converted implicitly to Integer.
            tblOffences_StudentsID_toPrint = dgvPunishments.CurrentRow.Cells("tblOffences_StudentsID").Value
        End If
        If tblOffences_StudentsID_toPrint = -1 Then
            MessageBox.Show("Δεν έχετε επιλέξει παράπτωμα.", "Ακύρωση προεπισκόπησης", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Return
        End If

        'Δεν θα ανοίξουμε τον εκτυπωτή
        PreviewSMS_Offence(tblOffences_StudentsID_toPrint)
    End Sub
    Private Sub PreviewSMS_Offence(ByVal tblOffences_StudentsID_toPrint As Integer)
        Dim sql As String
        '!*** ΜΕΡΟΣ 1ο: Αποβολή
        sql = "SELECT * FROM [Absence_Delay] WHERE tblOffences_StudentsID=" & tblOffences_StudentsID_toPrint
        Dim dtAbDel As DataTable = RunSqlAccessR(sql)

        '****** Παρτίδα αποβολών *******
        Dim abDays(,) As String = Nothing
        Dim ask As Boolean = False
        'Προσθήκη παρτίδας αποβολών - Αν η αποβολή περιλαμβάνει περισσότερες από μία ημέρες.
        If dtAbDel.Rows.Count > 0 Then
            ' Suspended_home is read from the first absence row only. It chooses the "Σπίτι" or
            ' "Σχολείο" wording and gates the full-day listing further down.
            ask = dtAbDel.Rows(0)("Suspended_home")
            ' Each distinct date, in ascending order, becomes one column of abDays: row 0 is the
            ' formatted date, row 1 the lowest period and row 2 the highest. For example, periods
            ' 3, 4 and 5 on one date give a start of 3 and an end of 5.
            For Each day In (From sqlad In dtAbDel.AsEnumerable Order By sqlad("AbDate") Select sqlad("AbDate")).Distinct 'Αγνοούμε τις διπλές ημερομηνίες.
                Dim start_Hour = (From sqlad In dtAbDel.AsEnumerable Where sqlad("AbDate") = day Select sqlad("Period")).Distinct.Min
                Dim final_Hour = (From sqlad In dtAbDel.AsEnumerable Where sqlad("AbDate") = day Select sqlad("Period")).Distinct.Max
                If IsNothing(abDays) Then
                    ReDim abDays(2, 0)
                    '1η(day - ημερομηνία), 2η(start_Hour - ώρα έναρξης), 3η(final_Hour - ώρα λήξης)
                    'abDays(0, odd - άρση) = ημερομηνία, abDays(1, odd - άρση) = ώρα έναρξης, abDays(2, odd - άρση) = ώρα λήξης 
                    abDays(0, abDays.Length / 3 - 1) = CDate(day).ToString("dddd, dd MMM yyyy")
                    abDays(1, abDays.Length / 3 - 1) = start_Hour
                    abDays(2, abDays.Length / 3 - 1) = final_Hour
                Else
                    ' abDays always has 3 rows, so Length/3 is the current column count. ReDim
                    ' Preserve can only grow the last dimension, which appends one column and
                    ' keeps the earlier days. For example, Length 6 means 2 columns; ReDim to
                    ' (2,2) gives 3 columns, and Length/3-1 = 2 points at the new column.
                    ReDim Preserve abDays(2, abDays.Length / 3)
                    '1η(day - ημερομηνία), 2η(start_Hour - ώρα έναρξης), 3η(final_Hour - ώρα λήξης)
                    'abDays(0, odd - άρση) = ημερομηνία, abDays(1, odd - άρση) = ώρα έναρξης, abDays(2, odd - άρση) = ώρα λήξης 
                    abDays(0, abDays.Length / 3 - 1) = CDate(day).ToString("dddd, dd MMM yyyy")
                    abDays(1, abDays.Length / 3 - 1) = start_Hour
                    abDays(2, abDays.Length / 3 - 1) = final_Hour

                End If
            Next
            'abDays ... τέλος
        End If

        '!*** ΜΕΡΟΣ 2ο: Συμμετέχεται
        sql = "SELECT * FROM [tblOffences_Students] WHERE [tblOffences_StudentsID]=" & tblOffences_StudentsID_toPrint
        Dim dtOff_Student As DataTable = RunSqlAccessR(sql)
        ' A missing assignment, offence or student row ends the preview silently, without a
        ' message.
        If dtOff_Student.Rows.Count = 0 Then Exit Sub

        ' The stored measures are separated by semicolons, and each piece becomes its own line of
        ' the message, so "A;B" gives two lines.
        Dim Punishments() As String = Split(dtOff_Student.Rows(0)("ofPun_Punishment"), ";") 'Επιλεγμένα παιδαγωγικά μέτρα
        Dim BDname As String = dtOff_Student.Rows(0)("ofPun_TeacherBD") 'Όνομα Β.Δ.

        sql = "SELECT * FROM [tblOffences] WHERE [OffenceID]=" & dtOff_Student.Rows(0)("of_st_OffenceID")
        Dim dtOffences As DataTable = RunSqlAccessR(sql)
        If dtOffences.Rows.Count = 0 Then Exit Sub
        Dim OffenceName As String = dtOffences.Rows(0)("OffenceName") 'Όνομα παραπτώματος

        sql = "SELECT [StudentID],[AM],[LastName],[FirstName],[Guardian],[Class],[OMP] FROM [Students] WHERE StudentID=" & dtOff_Student.Rows(0)("ofStudentID")
        Dim dtStud As DataTable = RunSqlAccessR(sql)
        If dtStud.Rows.Count = 0 Then Exit Sub
        ' fullname appears in the message text. StudentDiplay, which adds AM in front, is the
        ' label later searched for in the contacts tree.
        Dim fullname As String = dtStud.Rows(0)("LastName") & " " & dtStud.Rows(0)("FirstName")
        Dim cls As String = dtStud.Rows(0)("Class")
        Dim AM As String = dtStud.Rows(0)("AM")
        Dim StudentDiplay As String = dtStud.Rows(0)("AM") & " " & dtStud.Rows(0)("LastName") & " " & dtStud.Rows(0)("FirstName")
        Dim msg As String = ""

        msg &= "Με το μήνυμα αυτό σας πληροφορώ ότι επιβλήθηκαν στο παιδί σας (" & fullname & ") τα πιο κάτω παιδαγωγικά μέτρα: "
        msg &= vbNewLine

        'Εισαγωγή παιδαγωγικών μέτρων στο μήνυμα
        For Each Punishment As String In Punishments
            msg &= Punishment
            msg &= vbNewLine
        Next

        'Εισαγωγή παραπτώματος στο μήνυμα
        msg &= "Για το παράπτωμα: " & OffenceName & vbNewLine

        Dim suspended As Boolean = False
        Dim PrintOffenceFullDay As Boolean = False
        sql = "SELECT PrintOffenceFullDay FROM Settings"
        Dim dtsett = RunSqlAccessR(sql)
        'Εξαίρεση checking αν ο όρος δεν υπάρχει καθόλου στον πίνακα Settings π.χ. σε παλιές εγκαταστάσεις.
        If Not IsDBNull(dtsett.Rows(0).Item("PrintOffenceFullDay")) Then
            If dtsett.Rows(0).Item("PrintOffenceFullDay") Then
                PrintOffenceFullDay = True
            End If
        End If
        'Εισαγωγή παρτίδας ημερών
        If ask And PrintOffenceFullDay Then
            Dim sqlOfStID As Integer = dtOff_Student.Rows(0)("tblOffences_StudentsID")
            ' Groups the absence rows by date with a count per date. FullDay starts at 0 for every
            ' row and is set in the loop below. The Greek weekday name from FORMAT is what gets
            ' compared against the list returned by get8ora.
            sql = "SELECT AbDate, FORMAT(AbDate, 'dddd', 'el-GR') AS Day, COUNT(*) AS cnt" & _
                  ", 0 as FullDay FROM [Absence_Delay] WHERE tblOffences_StudentsID=" & sqlOfStID & _
                  "  GROUP BY AbDate"
            'Πρόσθεσα FORMAT(AbDate, 'dddd', 'el-GR') γιατί επιστρέφει την ημέρα με ελληνικούς χαρακτήρες.
            Dim dtAbsences As DataTable = RunSqlAccessR(sql)
            Dim workDayofWeek = get8ora()
            ' A day is flagged as full when its weekday is in get8ora's list and it has exactly 8
            ' records, or when it is not in the list and has exactly 7. A listed day with 7
            ' records, or an unlisted day with 8, stays 0.
            For Each sqlad As DataRow In dtAbsences.Rows 'Επεξεργασία ανά ημέρα
                'Adding flag to fullDay (1)
                If workDayofWeek.Contains(sqlad("Day")) And sqlad("cnt") = 8 Then 'Count all records with same day (8 hours or 7 hours)
                    sqlad("FullDay") = 1
                End If
                If Not workDayofWeek.Contains(sqlad("Day")) And sqlad("cnt") = 7 Then 'Count all records with same day (8 hours or 7 hours)
                    sqlad("FullDay") = 1
                End If
            Next
            ' o is a deferred query, so each Count and For Each re-evaluates it over dtAbsences.
            Dim o = From row In dtAbsences.AsEnumerable Where row("FullDay") = 1 Select New With {.AbDate = row("AbDate"), .Day = row("Day")}
            ' This wording also requires at least one absence date in abDays. Setting suspended
            ' stops the range layouts below from also being written.
            If o.Count > 0 AndAlso Not IsNothing(abDays) Then
                suspended = True
                Dim student_sex As String = "" 'Ανδρικό ή Θηλυκό
                sql = "SELECT Sex FROM tblRegistration_Students WHERE AM='" & Replace(AM, "'", "''") & "'"
                Dim dtSex As DataTable = RunSqlAccessR(sql)
                If dtSex.Rows.Count > 0 Then
                    student_sex = dtSex.Rows(0)("Sex")
                End If
                Dim checkgenre = "Ο/Η μαθητής/τρια"
                ' Sex holds the Greek letters Α or Θ. Any other value, or no registration row,
                ' keeps the neutral "Ο/Η μαθητής/τρια" form.
                If student_sex = "Α" Then 'Ανδρικό
                    checkgenre = "Ο μαθητής "
                ElseIf student_sex = "Θ" Then 'Θηλυκό
                    checkgenre = "Η μαθήτρια "
                End If
                ' A single full day takes the singular wording; two or more take the plural.
                If o.Count = 1 Then
                    msg &= checkgenre & "θα πρέπει να παραμείνει στο σπίτι κατά την ημερομηνία:"
                Else
                    msg &= checkgenre & "θα πρέπει να παραμείνει στο σπίτι κατά τις ημερομηνίες:"
                End If
                For Each datedayname In o
                    ' Each full day goes on its own line as dd/MM/yyyy followed by the Greek
                    ' weekday name.
                    msg += CDate(datedayname.AbDate).ToString("dd/MM/yyyy") + " - " + datedayname.Day + vbNewLine
                Next
            End If
        End If
        'Είναι πάνω από 7 ώρες, λόγω προβλημάτων στον κώδικα το άφηνα δημοσιευμένο, αλλά δεν είναι σύμφωνο με την απόφαση.

        'Αν δεν είναι αποβολή, αλλά υπήρχαν ώρες μεγαλύτερες από 7 που αντικατέστησαν του μαθητές από το σπίτι τότε...
        'Πρέπει η αποβολή να αφορά πάνω από 1 ημέρα π.χ. 2 συνεχόμενες ημέρες, τη Ε και Στ.
        If Not suspended Then
            If Not IsNothing(abDays) Then
                ' One unbroken run is written as a single sentence. It takes the date and start
                ' period from the first column of abDays and the date and end period from the
                ' last. For example, Thu periods 3–7 and Fri periods 1–4 give "Απο: Thursday…, 3η
                ' περίοδο" and "Μέχρι: Friday…, 4η περίοδο".
                If IsConsecutiveDays(tblOffences_StudentsID_toPrint) Then
                    msg &= "Το παιδαγωγικό μέτρο της αποβολής επιβλήθηκε για τις ημερομηνίες:"
                    msg &= vbNewLine
                    msg &= "Απο: "
                    msg &= abDays(0, 0) & ", " & abDays(1, 0) & "η περίοδο"
                    msg &= vbNewLine
                    msg &= "Μέχρι: "
                    msg &= abDays(0, abDays.Length / 3 - 1) & ", " & abDays(2, abDays.Length / 3 - 1) & "η περίοδο"
                    msg &= vbNewLine
                    msg &= "Για τη διάρκεια του παιδαγωγικού μέτρου ο μαθητής/τρια θα πρέπει να βρίσκεται στο "
                    If ask Then
                        msg &= "Σπίτι"
                    Else 'Στο σχολείο
                        msg &= "Σχολείο"
                    End If
                Else
                    'Ομαδοποίηση των συνεχόμενων ημερομηνιών
                    Dim q = From sqlad In dtAbDel.AsEnumerable Order By sqlad("AbDate") Select sqlad("AbDate")
                    ' Distinct dates in ascending order; each run of consecutive weekdays among
                    ' them is written as one entry.
                    Dim o = q.Distinct
                    msg &= "Το παιδαγωγικό μέτρο της αποβολής επιβλήθηκε για τις ημερομηνίες:" & vbNewLine

                    'Για κάθε ομάδα συνεχόμενων ημερομηνιών δημιουργώ 1 εγγραφή
                    If o.Count >= 2 Then
                        Dim datefrom As DateTime = o(0)
                        Dim dateFrom_Step_by_Step As DateTime = datefrom
                        Dim cnt As Integer = 0
                        Dim consec As Integer = 0

                        ' consec indexes the first date not yet consumed, and each pass writes one
                        ' run starting at datefrom.
                        Do Until consec > o.Count - 1
                            dateFrom_Step_by_Step = o(consec)
                            Dim datetoN As DateTime = o(consec)
                            ' The run grows while the next stored date equals the next expected
                            ' weekday. Trace Thu, Fri, Mon: after Thu the expected date is Fri,
                            ' which matches; after Fri the loop skips Sat and Sun to Mon, which
                            ' matches; the result is one run from Thu to Mon. Trace Mon, Wed:
                            ' after Mon the expected date is Tue, which differs from Wed, so Mon
                            ' is written alone and Wed starts the next run.
                            Do Until dateFrom_Step_by_Step.Date <> datetoN.Date 'Αν είναι ίδιες τότε προχώρησε στην επόμενη.
                                dateFrom_Step_by_Step = dateFrom_Step_by_Step.AddDays(1)
                                'Round up to weekdays.
                                Do Until Not (dateFrom_Step_by_Step.DayOfWeek = DayOfWeek.Saturday Or dateFrom_Step_by_Step.DayOfWeek = DayOfWeek.Sunday)
                                    dateFrom_Step_by_Step = dateFrom_Step_by_Step.AddDays(1)
                                Loop
                                consec = consec + 1
                                ' Leaving here when every date is consumed keeps o(consec) within
                                ' range.
                                If consec = o.Count Then Exit Do 'αποφυγή out of bounds
                                datetoN = o(consec)

                            Loop
                            ' consec now points one past the run, so the entry before it is the
                            ' run's last date.
                            Dim lastdate As DateTime = o(consec - 1)
                            If lastdate.Date = datefrom.Date Then 'Τότε πρόκειται για 1 μέρα αποβολή.
                                msg &= datefrom.ToString("dddd, dd MMM yyyy")
                            Else
                                msg &= "Από: " & datefrom.ToString("dddd, dd MMM yyyy") & " Μέχρι: " & lastdate.ToString("dddd, dd MMM yyyy")
                            End If
                            ' When dates remain, a "και" separator is written and the next run
                            ' starts at the first unconsumed date.
                            If consec < o.Count Then
                                msg &= vbNewLine & "και" & vbNewLine
                                datefrom = o(consec)
                            End If
                        Loop
                    End If

                    msg &= vbNewLine
                    msg &= "Για τη διάρκεια του παιδαγωγικού μέτρου ο μαθητής/τρια θα πρέπει να βρίσκεται στο "
                    If ask Then
                        msg &= "Σπίτι"
                    Else 'Στο σχολείο
                        msg &= "Σχολείο"
                    End If
                End If
            End If
        End If

        msg &= vbNewLine
        ' Every path that reaches here ends the message with the deputy head's name from
        ' ofPun_TeacherBD.
        msg &= "Ο/Η " & "Β.Διευθυντής/ντρια: "
        msg &= BDname


        '!!!!*********!!!!!
        'Άνοιγμα φόρμας αποστολής μηνύματος
        Dim w = New frmSMS
        Dim p As String
        ' The text is set first, then TreeViewFill populates the contacts tree that CheckNode
        ' searches below.
        w.txtSMS.Text = msg
        w.TreeViewFill()
        Dim acnt() As String = Nothing
        p = StudentDiplay
        ' acnt starts as Nothing, so this branch runs and the array ends up holding the single
        ' entry StudentDiplay.
        If IsNothing(acnt) Then
            ReDim acnt(0)
            acnt(acnt.Count - 1) = p
        Else
            If Not acnt.Contains(p) Then
                ReDim Preserve acnt(acnt.Count)
                acnt(acnt.Count - 1) = p
            End If
        End If
        If Not IsNothing(acnt) Then
            'Έλεγχος αν υπάρχει νούμερο τηλεφώνου.
            'Δεν χρειάζεται να ενημερώσω ολόκληρο το treeview, ομαδοποιημένο ανά Α-Ω, μόνο οι μαθητές που αφορά το παράπτωμα.
            Dim hasAccount As Boolean = False
            For Each student As String In acnt
                ' hasAccount becomes True if CheckNode returns True for any entry in acnt.
                If CheckNode(w.tvContacts.Nodes, student, False) Then 'Αν με λίγα λόγια το δέντρο έχει νούμερο!
                    hasAccount = True
                End If
            Next
            If hasAccount Then
                'Αποστολή μηνύματος
                w.ShowDialog()
                w.Dispose()
            Else
                'Ενημερώνει χρήστη για έλλειψη νούμερου τηλεφώνου.
                MsgBox("Δεν υπάρχει καταχωρημένο τηλέφωνο για κανένα μαθητή/τρια." & vbNewLine &
                       "Η αποστολή του μηνύματος δεν μπορεί να πραγματοποιηθεί.", vbInformation _
                       , "Δεν υπάρχει τηλέφωνο.")
                w.Dispose()
            End If
        Else
            'Ενημερώνει χρήστη για έλλειψη νούμερου τηλεφώνου.
            MsgBox("Δεν υπάρχουν μαθητές για αποστολή μηνύματος.", vbInformation _
                   , "Ακύρωση αποστολής.")
        End If

    End Sub
    ''' <summary>
    ''' Re-reads the absence rows and returns True when the distinct dates, in ascending order,
    ''' follow one another as weekdays with Saturdays and Sundays skipped. For example, Fri then Mon
    ''' gives True, and Mon then Wed gives False.
    ''' </summary>
    Private Function IsConsecutiveDays(ByVal tblOff_StID_toPrint As Integer)
        Dim sql As String
        sql = "SELECT * FROM [Absence_Delay] WHERE tblOffences_StudentsID=" & tblOff_StID_toPrint
        Dim dtAbDel As DataTable = RunSqlAccessR(sql)
        Dim datesonly = (From sqlad In dtAbDel.AsEnumerable Order By sqlad("AbDate") Select sqlad("AbDate")).Distinct
        Dim isConsecutive As Boolean = True
        ' The expected date starts at the earliest absence date. Each iteration moves it past any
        ' weekend, compares it with the stored date, then advances it by one day. One mismatch
        ' makes the result False for good.
        Dim dateFrom_Step_by_Step As DateTime = datesonly(0)
        For Each xdate As DateTime In datesonly
            Do Until Not (dateFrom_Step_by_Step.DayOfWeek = DayOfWeek.Saturday Or dateFrom_Step_by_Step.DayOfWeek = DayOfWeek.Sunday)
                dateFrom_Step_by_Step = dateFrom_Step_by_Step.AddDays(1)
            Loop
            If Not (dateFrom_Step_by_Step = xdate) Then
                isConsecutive = False
            End If
            dateFrom_Step_by_Step = dateFrom_Step_by_Step.AddDays(1)
        Next
        Return isConsecutive
    End Function
#End Region
End Class
