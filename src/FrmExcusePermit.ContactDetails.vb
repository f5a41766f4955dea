' Builds a formatted contact report for one student in the rich text box rtbContactDetails_In_Out,
' and gives the form its two save handlers. GetDetails finds the student's StudentID and choices
' in the in-memory tables. It works out the periods the student will be away on the leave day and
' lists any matching tests from tblDeclareTest_ in red. It then queries the two registration
' tables by AM through RunSqlAccessR and writes the student, father, mother, guardian and
' emergency-contact sections. Every piece of text is appended at the end of the box, and the
' method never clears it, so calling it again adds a second report below the first. Headings are
' styled afterwards by selecting the span between a remembered start offset and the heading
' length.
Partial Public Class FrmExcusePermit
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' AM identifies the student in every lookup, and stClass is compared as a string against each
    ''' test's tstTmSynd. FirstName and LastName are printed as given and are not read from the
    ''' database. The order is fixed: the period range must exist before the test query is
    ''' enumerated, and the two registration tables are loaded before any text that depends on them
    ''' is written.
    ''' </summary>
    Public Sub GetDetails(ByVal AM As String, ByVal stClass As String, ByVal FirstName As String, ByVal LastName As String)

        ' ElementAtOrDefault returns Nothing when no student has this AM, and that becomes
        ' StudentID 0, which has no choices.
        Dim StudentID As Integer = (From st As DataRow In Students_ Where st("AM") = AM Select st("StudentID")).ElementAtOrDefault(0)
        ' The choices are kept as boxed Objects, so the later Contains call matches a test's
        ' tstTmSynd only when both the value and its runtime type are equal to a stored choice.
        Dim StudentChoices As List(Of Object) = (From sc As DataRow In StudentChoices_ Where sc("StudentID") = StudentID Select sc("Choice")).ToList
        ' stPeriod stays Nothing until the loop below adds a period. If the loop never runs, it is
        ' still Nothing when the test query reads it, which is why that query checks for Nothing
        ' first.
        Dim stPeriod() As Integer = Nothing

        ' These default times are used only when the leave-time picker does not exist on the form.
        Dim stHSLeaveTime As String = "07:30"
        Dim stHSReturnTime As String = "13:35"

        ' The leave day defaults to today by the database server's clock. Test dates are formatted
        ' with the same pattern under the same culture, so the string comparison in the query
        ' holds whatever date separator the culture uses.
        Dim dtLeaveDay As String = GetDateTimeFromSQLServer.ToString("yyyy/MM/dd")

        ' Only the time picker is checked for Nothing. When it exists, dtpReturnDateTime and
        ' dtpLeaveDateTime_Date_In_Out are read as well, so all three must be present together.
        If Not IsNothing(dtpLeaveDateTime_Time_In_Out) Then
            stHSLeaveTime = dtpLeaveDateTime_Time_In_Out.Value.ToString("HH:mm")
            stHSReturnTime = dtpReturnDateTime.Value.ToString("HH:mm")
            dtLeaveDay = dtpLeaveDateTime_Date_In_Out.Value.ToString("yyyy/MM/dd")
        End If

        Dim stHSLeftStart As Integer = CalcPeriod(stHSLeaveTime)
        ' A 0 from CalcPeriod widens the range to the first period at the start side.
        stHSLeftStart = If(stHSLeftStart = 0, 1, stHSLeftStart)
        Dim stHSLeftFinish As Integer = CalcPeriod(stHSReturnTime)
        ' A 0 on the return side widens the range to period 7. For example, if CalcPeriod gives 3
        ' for the leave time and 0 for the return time, the range becomes periods 3 to 7.
        stHSLeftFinish = If(stHSLeftFinish = 0, 7, stHSLeftFinish)

        ' The range includes both ends, so periods 3 to 5 give {3, 4, 5}. If the start is greater
        ' than the finish, the loop does not run and no test can match.
        For n As Integer = stHSLeftStart To stHSLeftFinish

            If IsNothing(stPeriod) Then
                ReDim stPeriod(0)
                stPeriod(0) = n
            Else
                ' ReDim Preserve with the current Length as the new upper bound grows the array by
                ' exactly one slot, which the next line fills.
                ReDim Preserve stPeriod(stPeriod.Length)
                stPeriod(stPeriod.Length - 1) = n
            End If
        Next

        ' This query is deferred. Count and the For Each below each re-read tblDeclareTest_. A
        ' test is the student's when it is set for the student's class or one of the choices, on
        ' the leave day, in one of the periods away.
        Dim TestRows = (From dt As DataRow In tblDeclareTest_ Where (dt("tstTmSynd").ToString = stClass Or StudentChoices.Contains(dt("tstTmSynd"))) AndAlso Not IsDBNull(dt("tstTestDate")) AndAlso CDate(dt("tstTestDate")).ToString("yyyy/MM/dd") = dtLeaveDay AndAlso stPeriod IsNot Nothing AndAlso stPeriod.Contains(dt("tstPeriod"))
                        Select tstSubject = dt("tstSubject"), tstPeriod = dt("tstPeriod"), tstTeacher = dt("tstTeacher"))
        Dim sSQL As String

        ' Single quotes in AM are doubled so that the value stays inside the SQL string literal.
        sSQL = "SELECT FatherName,MotherName,StMobNo,HomeAddress,PostalCode,TownVillage,HomeLandLine,F_WorkAddress,F_WorkPhone,F_MobPhone,M_WorkAddress,M_WorkPhone,M_MobPhone,DefaultTel," &
        "FatherLastName,MotherLastName,GuardianName,GuardianLastName," &
        "FatherCommunicationLanguage,MotherCommunicationLanguage,FatherHomeAddress,FatherTownVillage,FatherPostalCode,FatherHomePhone,MotherHomeAddress,MotherTownVillage,MotherPostalCode,MotherHomePhone," &
        "FatherLivingStatus,MotherLivingStatus,GuardianProperty,GuardianPhoneNumber" &
        " FROM tblRegistration_Students WHERE" & " AM='" & Replace(AM, "'", "''") & "'"
        ' Only Rows(0) of this result is ever read, so any extra rows for the same AM are ignored.
        Dim dtEssentialContactInfo As DataTable = RunSqlAccessR(sSQL, -10, 0)
        sSQL = "SELECT Guardian,ChildKeeper,ContactPerson,ContactNumber,ContactRelationship,StudentHealthProblems,StudentHealthProblems_Contact,PublicHelp_Any,PublicHelp_EEE,Facilities,OtherProblems" &
        " FROM tblRegistration_OtherInfo WHERE" & " AM='" & Replace(AM, "'", "''") & "'"
        ' This result drives only the emergency-contact section at the end, which runs even when
        ' the first query returns no row.
        Dim dtOtherInfo As DataTable = RunSqlAccessR(sSQL, -10, 0)

        Dim sFieldName As String
        Dim StartPoint As Integer

        sFieldName = "Στοιχεία Μαθητή/τριας"
        ' Heading pattern used throughout: record the current text length, append the heading,
        ' select exactly that span, then set its font.
        StartPoint = rtbContactDetails_In_Out.Text.Length
        rtbContactDetails_In_Out.AppendText(sFieldName)
        rtbContactDetails_In_Out.Select(StartPoint, sFieldName.Length)
        rtbContactDetails_In_Out.SelectionFont = New Font(rtbContactDetails_In_Out.Font, FontStyle.Bold Or FontStyle.Underline)

        StartPoint = rtbContactDetails_In_Out.Text.Length
        rtbContactDetails_In_Out.AppendText(":")
        rtbContactDetails_In_Out.AppendText(ControlChars.NewLine)
        rtbContactDetails_In_Out.AppendText(ControlChars.Tab)

        ' Count enumerates the deferred query once, and the For Each loop enumerates it a second
        ' time.
        If TestRows.Count > 0 Then
            StartPoint = rtbContactDetails_In_Out.Text.Length
            rtbContactDetails_In_Out.AppendText("Διαγώνισμα: ")
            For Each ts In TestRows
                rtbContactDetails_In_Out.AppendText("Μάθημα:  " & ts.tstSubject & " - ")
                rtbContactDetails_In_Out.AppendText("Περίοδος:  " & ts.tstPeriod & " - ")
                rtbContactDetails_In_Out.AppendText("Καθηγητής:  " & ts.tstTeacher)
                ' The selection runs from the label's start to the end of the text, so each pass
                ' recolors the whole test block written so far, including the current test.
                rtbContactDetails_In_Out.Select(StartPoint, rtbContactDetails_In_Out.Text.Length)
                rtbContactDetails_In_Out.SelectionColor = Color.Red
                rtbContactDetails_In_Out.AppendText(ControlChars.NewLine)
                rtbContactDetails_In_Out.AppendText(ControlChars.Tab)
            Next
        End If

        StartPoint = rtbContactDetails_In_Out.Text.Length
        rtbContactDetails_In_Out.AppendText("Ονοματεπώνυμο: ")
        rtbContactDetails_In_Out.AppendText(FirstName)
        rtbContactDetails_In_Out.AppendText(" ")
        rtbContactDetails_In_Out.AppendText(LastName)

        rtbContactDetails_In_Out.AppendText(ControlChars.NewLine)
        rtbContactDetails_In_Out.AppendText(ControlChars.Tab)

        rtbContactDetails_In_Out.AppendText("Διεύθυνση Διαμονής: ")

        ' When there is no registration row, the address label is left with nothing after it, and
        ' the parent and guardian sections are skipped entirely.
        If dtEssentialContactInfo.Rows.Count > 0 Then

            rtbContactDetails_In_Out.AppendText(dtEssentialContactInfo.Rows(0).Item("HomeAddress").ToString)
            rtbContactDetails_In_Out.AppendText(" ")
            rtbContactDetails_In_Out.AppendText(dtEssentialContactInfo.Rows(0).Item("PostalCode").ToString)
            rtbContactDetails_In_Out.AppendText(" ")
            rtbContactDetails_In_Out.AppendText(dtEssentialContactInfo.Rows(0).Item("TownVillage").ToString)

            rtbContactDetails_In_Out.AppendText(ControlChars.NewLine)
            rtbContactDetails_In_Out.AppendText(ControlChars.Tab)

            rtbContactDetails_In_Out.AppendText("Σταθερό Τηλέφωνο: ")
            ' ToString turns DBNull into an empty string, so this one test covers both a null and
            ' a blank field before the raw value is appended.
            If dtEssentialContactInfo.Rows(0).Item("HomeLandLine").ToString <> "" Then
                rtbContactDetails_In_Out.AppendText(dtEssentialContactInfo.Rows(0).Item("HomeLandLine"))
            Else
                rtbContactDetails_In_Out.AppendText(" - ")
            End If

            rtbContactDetails_In_Out.AppendText(ControlChars.Tab)

            rtbContactDetails_In_Out.AppendText("Κινητό Τηλέφωνο: ")
            If dtEssentialContactInfo.Rows(0).Item("StMobNo").ToString <> "" Then
                rtbContactDetails_In_Out.AppendText(dtEssentialContactInfo.Rows(0).Item("StMobNo"))
            Else
                rtbContactDetails_In_Out.AppendText(" - ")
            End If

            rtbContactDetails_In_Out.AppendText(ControlChars.NewLine)
            rtbContactDetails_In_Out.AppendText(ControlChars.NewLine)

            sFieldName = "Στοιχεία Πατέρα"
            StartPoint = rtbContactDetails_In_Out.Text.Length
            rtbContactDetails_In_Out.AppendText(sFieldName)
            rtbContactDetails_In_Out.Select(StartPoint, sFieldName.Length)
            rtbContactDetails_In_Out.SelectionFont = New Font(rtbContactDetails_In_Out.Font, FontStyle.Bold Or FontStyle.Underline)

            Dim FatherLivingStatus As Integer = 1
            ' A null status keeps the default of 1, so a missing value is treated the same as
            ' status 1 and shows the full details.
            If Not IsDBNull(dtEssentialContactInfo.Rows(0).Item("FatherLivingStatus")) Then FatherLivingStatus = dtEssentialContactInfo.Rows(0).Item("FatherLivingStatus")

            ' Status 1 or 2 prints the father's details, and 2 also adds the italic note. Any
            ' other value prints only the red notice in place of the details.
            If FatherLivingStatus = 2 Or FatherLivingStatus = 1 Then

                If FatherLivingStatus = 2 Then
                    StartPoint = rtbContactDetails_In_Out.Text.Length
                    sFieldName = " (Ο Πατέρας δεν μένει με την οικογένεια)"
                    rtbContactDetails_In_Out.AppendText(sFieldName)
                    rtbContactDetails_In_Out.Select(StartPoint, sFieldName.Length)
                    rtbContactDetails_In_Out.SelectionFont = New Font(rtbContactDetails_In_Out.Font, FontStyle.Italic)
                End If

                rtbContactDetails_In_Out.AppendText(":")
                rtbContactDetails_In_Out.AppendText(ControlChars.NewLine)
                rtbContactDetails_In_Out.AppendText(ControlChars.Tab)

                rtbContactDetails_In_Out.AppendText("Ονοματεπώνυμο: ")
                rtbContactDetails_In_Out.AppendText(dtEssentialContactInfo.Rows(0).Item("FatherName").ToString)
                rtbContactDetails_In_Out.AppendText(" ")
                rtbContactDetails_In_Out.AppendText(dtEssentialContactInfo.Rows(0).Item("FatherLastName").ToString)

                rtbContactDetails_In_Out.AppendText(ControlChars.NewLine)
                rtbContactDetails_In_Out.AppendText(ControlChars.Tab)

                rtbContactDetails_In_Out.AppendText("Διεύθυνση Εργασίας: ")
                If dtEssentialContactInfo.Rows(0).Item("F_WorkAddress").ToString <> "" Then
                    rtbContactDetails_In_Out.AppendText(dtEssentialContactInfo.Rows(0).Item("F_WorkAddress"))
                Else
                    rtbContactDetails_In_Out.AppendText(" - ")
                End If

                rtbContactDetails_In_Out.AppendText(ControlChars.NewLine)
                rtbContactDetails_In_Out.AppendText(ControlChars.Tab)

                rtbContactDetails_In_Out.AppendText("Σταθερό Τηλέφωνο: ")
                If dtEssentialContactInfo.Rows(0).Item("FatherHomePhone").ToString <> "" Then
                    rtbContactDetails_In_Out.AppendText(dtEssentialContactInfo.Rows(0).Item("FatherHomePhone"))
                Else
                    rtbContactDetails_In_Out.AppendText(" - ")
                End If

                rtbContactDetails_In_Out.AppendText(ControlChars.Tab)

                rtbContactDetails_In_Out.AppendText("Κινητό Τηλέφωνο: ")
                If dtEssentialContactInfo.Rows(0).Item("F_MobPhone").ToString <> "" Then
                    rtbContactDetails_In_Out.AppendText(dtEssentialContactInfo.Rows(0).Item("F_MobPhone"))
                    ' DefaultTel 2 or 5 tags the father's mobile with "(SMS)". Together with the
                    ' mother's check (3 or 5), a value of 5 tags both mobiles and 4 tags neither.
                    ' A null DefaultTel is checked first and adds no tag.
                    If Not IsDBNull(dtEssentialContactInfo.Rows(0).Item("DefaultTel")) AndAlso (dtEssentialContactInfo.Rows(0).Item("DefaultTel") = 2 Or dtEssentialContactInfo.Rows(0).Item("DefaultTel") = 5) Then rtbContactDetails_In_Out.AppendText(" (SMS)")
                Else : rtbContactDetails_In_Out.AppendText(" - ")
                End If

                rtbContactDetails_In_Out.AppendText(ControlChars.Tab)

                rtbContactDetails_In_Out.AppendText("Τηλέφωνο Εργασίας: ")
                If dtEssentialContactInfo.Rows(0).Item("F_WorkPhone").ToString <> "" Then
                    rtbContactDetails_In_Out.AppendText(dtEssentialContactInfo.Rows(0).Item("F_WorkPhone"))
                Else
                    rtbContactDetails_In_Out.AppendText(" - ")
                End If

            Else

                ' In this branch the ":" and the tab after the heading are not written, so the red
                ' notice starts on its own indented line.
                rtbContactDetails_In_Out.AppendText(ControlChars.NewLine)
                rtbContactDetails_In_Out.AppendText(ControlChars.Tab)

                StartPoint = rtbContactDetails_In_Out.Text.Length
                sFieldName = "Ο Πατέρας Απεβίωσε"

                rtbContactDetails_In_Out.AppendText(sFieldName)
                rtbContactDetails_In_Out.Select(StartPoint, sFieldName.Length)
                rtbContactDetails_In_Out.SelectionColor = Color.Red
            End If

            rtbContactDetails_In_Out.AppendText(ControlChars.NewLine)
            rtbContactDetails_In_Out.AppendText(ControlChars.NewLine)

            sFieldName = "Στοιχεία Μητέρας"
            StartPoint = rtbContactDetails_In_Out.Text.Length
            rtbContactDetails_In_Out.AppendText(sFieldName)
            rtbContactDetails_In_Out.Select(StartPoint, sFieldName.Length)
            rtbContactDetails_In_Out.SelectionFont = New Font(rtbContactDetails_In_Out.Font, FontStyle.Bold Or FontStyle.Underline)

            Dim MotherLivingStatus As Integer = 1
            ' The mother's section follows the same status rules as the father's above: null
            ' counts as 1, 1 or 2 shows details, and any other value shows the red notice.
            If Not IsDBNull(dtEssentialContactInfo.Rows(0).Item("MotherLivingStatus")) Then MotherLivingStatus = dtEssentialContactInfo.Rows(0).Item("MotherLivingStatus")

            If MotherLivingStatus = 2 Or MotherLivingStatus = 1 Then

                If MotherLivingStatus = 2 Then
                    StartPoint = rtbContactDetails_In_Out.Text.Length
                    sFieldName = " (Η Μητέρα δεν μένει με την οικογένεια)"
                    rtbContactDetails_In_Out.AppendText(sFieldName)
                    rtbContactDetails_In_Out.Select(StartPoint, sFieldName.Length)
                    rtbContactDetails_In_Out.SelectionFont = New Font(rtbContactDetails_In_Out.Font, FontStyle.Italic)
                End If

                rtbContactDetails_In_Out.AppendText(":")
                rtbContactDetails_In_Out.AppendText(ControlChars.NewLine)
                rtbContactDetails_In_Out.AppendText(ControlChars.Tab)

                rtbContactDetails_In_Out.AppendText("Ονοματεπώνυμο: ")
                rtbContactDetails_In_Out.AppendText(dtEssentialContactInfo.Rows(0).Item("MotherName").ToString)
                rtbContactDetails_In_Out.AppendText(" ")
                rtbContactDetails_In_Out.AppendText(dtEssentialContactInfo.Rows(0).Item("MotherLastName").ToString)

                rtbContactDetails_In_Out.AppendText(ControlChars.NewLine)
                rtbContactDetails_In_Out.AppendText(ControlChars.Tab)

                rtbContactDetails_In_Out.AppendText("Διεύθυνση Εργασίας: ")
                If dtEssentialContactInfo.Rows(0).Item("M_WorkAddress").ToString <> "" Then
                    rtbContactDetails_In_Out.AppendText(dtEssentialContactInfo.Rows(0).Item("M_WorkAddress"))
                Else
                    rtbContactDetails_In_Out.AppendText(" - ")
                End If

                rtbContactDetails_In_Out.AppendText(ControlChars.NewLine)
                rtbContactDetails_In_Out.AppendText(ControlChars.Tab)

                rtbContactDetails_In_Out.AppendText("Σταθερό Τηλέφωνο: ")
                If dtEssentialContactInfo.Rows(0).Item("MotherHomePhone").ToString <> "" Then
                    rtbContactDetails_In_Out.AppendText(dtEssentialContactInfo.Rows(0).Item("MotherHomePhone"))
                Else
                    rtbContactDetails_In_Out.AppendText(" - ")
                End If

                rtbContactDetails_In_Out.AppendText(ControlChars.Tab)

                rtbContactDetails_In_Out.AppendText("Κινητό Τηλέφωνο: ")
                If dtEssentialContactInfo.Rows(0).Item("M_MobPhone").ToString <> "" Then
                    rtbContactDetails_In_Out.AppendText(dtEssentialContactInfo.Rows(0).Item("M_MobPhone"))
                    ' DefaultTel 3 or 5 tags the mother's mobile, mirroring the father's 2 or 5.
                    If Not IsDBNull(dtEssentialContactInfo.Rows(0).Item("DefaultTel")) AndAlso (dtEssentialContactInfo.Rows(0).Item("DefaultTel") = 3 Or dtEssentialContactInfo.Rows(0).Item("DefaultTel") = 5) Then rtbContactDetails_In_Out.AppendText(" (SMS)")
                Else : rtbContactDetails_In_Out.AppendText(" - ")
                End If

                rtbContactDetails_In_Out.AppendText(ControlChars.Tab)

                rtbContactDetails_In_Out.AppendText("Τηλέφωνο Εργασίας: ")
                If dtEssentialContactInfo.Rows(0).Item("M_WorkPhone").ToString <> "" Then
                    rtbContactDetails_In_Out.AppendText(dtEssentialContactInfo.Rows(0).Item("M_WorkPhone"))
                Else
                    rtbContactDetails_In_Out.AppendText(" - ")
                End If

            Else

                rtbContactDetails_In_Out.AppendText(ControlChars.NewLine)
                rtbContactDetails_In_Out.AppendText(ControlChars.Tab)

                StartPoint = rtbContactDetails_In_Out.Text.Length
                sFieldName = "Η Μητέρα Απεβίωσε"

                rtbContactDetails_In_Out.AppendText(sFieldName)
                rtbContactDetails_In_Out.Select(StartPoint, sFieldName.Length)
                rtbContactDetails_In_Out.SelectionColor = Color.Red
            End If

            ' The guardian section appears only when GuardianName is non-empty, so the raw item
            ' appended below is never DBNull.
            If dtEssentialContactInfo.Rows(0).Item("GuardianName").ToString <> "" Then

                rtbContactDetails_In_Out.AppendText(ControlChars.NewLine)
                rtbContactDetails_In_Out.AppendText(ControlChars.NewLine)

                sFieldName = "Στοιχεία Κηδεμόνα"
                StartPoint = rtbContactDetails_In_Out.Text.Length
                rtbContactDetails_In_Out.AppendText(sFieldName)
                rtbContactDetails_In_Out.Select(StartPoint, sFieldName.Length)
                rtbContactDetails_In_Out.SelectionFont = New Font(rtbContactDetails_In_Out.Font, FontStyle.Bold Or FontStyle.Underline)
                ' Only the heading text is styled. This note and the colon are appended after the
                ' selection was formatted.
                rtbContactDetails_In_Out.AppendText(" (στην περίπτωση που είναι άλλος από τους γονείς)")
                rtbContactDetails_In_Out.AppendText(":")

                rtbContactDetails_In_Out.AppendText(ControlChars.NewLine)
                rtbContactDetails_In_Out.AppendText(ControlChars.Tab)
                rtbContactDetails_In_Out.AppendText("Ονοματεπώνυμο: ")
                rtbContactDetails_In_Out.AppendText(dtEssentialContactInfo.Rows(0).Item("GuardianName"))
                rtbContactDetails_In_Out.AppendText(" ")
                rtbContactDetails_In_Out.AppendText(dtEssentialContactInfo.Rows(0).Item("GuardianLastName").ToString)

                rtbContactDetails_In_Out.AppendText(ControlChars.NewLine)
                rtbContactDetails_In_Out.AppendText(ControlChars.Tab)
                rtbContactDetails_In_Out.AppendText("Ιδιότητα: ")
                rtbContactDetails_In_Out.AppendText(dtEssentialContactInfo.Rows(0).Item("GuardianProperty").ToString)
                rtbContactDetails_In_Out.AppendText(ControlChars.NewLine)

                rtbContactDetails_In_Out.AppendText(ControlChars.Tab)
                rtbContactDetails_In_Out.AppendText("Τηλέφωνο: ")
                rtbContactDetails_In_Out.AppendText(dtEssentialContactInfo.Rows(0).Item("GuardianPhoneNumber").ToString)

            End If

        End If

        ' Every row with a non-empty ContactPerson becomes a contact entry. The query is deferred,
        ' so Count and the loop each filter dtOtherInfo again.
        Dim qSettings = From ot As DataRow In dtOtherInfo Where ot("ContactPerson").ToString <> ""
                                 Select ContactPerson = ot("ContactPerson"), ContactNumber = ot("ContactNumber"), ContactRelationship = ot("ContactRelationship")

        If qSettings.Count > 0 Then

            rtbContactDetails_In_Out.AppendText(ControlChars.NewLine)
            rtbContactDetails_In_Out.AppendText(ControlChars.NewLine)

            sFieldName = "Στοιχεία Άμεσης Ανάγκης"
            StartPoint = rtbContactDetails_In_Out.Text.Length
            rtbContactDetails_In_Out.AppendText(sFieldName)
            rtbContactDetails_In_Out.Select(StartPoint, sFieldName.Length)
            rtbContactDetails_In_Out.SelectionFont = New Font(rtbContactDetails_In_Out.Font, FontStyle.Bold Or FontStyle.Underline)
            StartPoint = rtbContactDetails_In_Out.Text.Length
            ' StartPoint is taken again here so that only this note is italic and the bold,
            ' underlined heading keeps its style.
            sFieldName = " (στην περίπτωση που δεν είναι δυνατή η επικοινωνία με τους γονείς)"
            rtbContactDetails_In_Out.AppendText(sFieldName)
            rtbContactDetails_In_Out.Select(StartPoint, sFieldName.Length)
            rtbContactDetails_In_Out.SelectionFont = New Font(rtbContactDetails_In_Out.Font, FontStyle.Italic)
            rtbContactDetails_In_Out.AppendText(":")

            ' Each contact starts with a new line, so the last entry ends without a trailing
            ' newline.
            For Each ct In qSettings
                rtbContactDetails_In_Out.AppendText(ControlChars.NewLine)
                rtbContactDetails_In_Out.AppendText(ControlChars.Tab)

                rtbContactDetails_In_Out.AppendText("Ονοματεπώνυμο: ")
                rtbContactDetails_In_Out.AppendText(ct.ContactPerson)

                rtbContactDetails_In_Out.AppendText(ControlChars.NewLine)
                rtbContactDetails_In_Out.AppendText(ControlChars.Tab)
                rtbContactDetails_In_Out.AppendText("Ιδιότητα: ")
                rtbContactDetails_In_Out.AppendText(ct.ContactRelationship)

                rtbContactDetails_In_Out.AppendText(ControlChars.NewLine)
                rtbContactDetails_In_Out.AppendText(ControlChars.Tab)
                rtbContactDetails_In_Out.AppendText("Τηλέφωνο: ")
                rtbContactDetails_In_Out.AppendText(ct.ContactNumber)

            Next

        End If
    End Sub


    Private Sub MnuFile_Save_Click(sender As Object, e As EventArgs) Handles mnuFile_Save.Click

        ' The menu item and the toolbar button both go through SavePermit, so saving behaves the
        ' same from either.
        SavePermit()

    End Sub

    Private Sub TsbSave_Click(sender As Object, e As EventArgs) Handles tsbSave.Click

        ' Same path as the menu Save item above. Any change to saving belongs in SavePermit so
        ' that both entry points stay in step.
        SavePermit()

    End Sub


End Class
