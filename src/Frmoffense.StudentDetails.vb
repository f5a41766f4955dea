' Shows a selected student's contact details and turns a typed expulsion phrase into punishment
' settings on the offence form. When the row selected in dgvStudents changes, the handler clears
' rtbContactDetails and calls GetDetails only for users with UserPrivilages() below 4 or whose
' first extra duty in tblExtraDuties_ is type 1 or 16. It then moves cbPun_Students to the same
' StudentID. GetDetails reads the name from the in-memory Students_ table and two registration
' tables from the database, all keyed by the AM string. It appends a styled Greek report section
' by section into the rich text box. The txtPun_Other handler parses phrases such as "2 μέρες
' αποβολή" into chklbPunishment, cbPun_No, cbPun_PerDay and cbPun_SusPar, then empties the text
' box.
Partial Public Class Frmoffense
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the report for one student by appending text to rtbContactDetails in a fixed order:
    ''' student, father, mother, guardian, emergency contact. Each heading is styled just after it
    ''' is appended. Sections after the student's name need a tblRegistration_Students row for this
    ''' AM. The emergency section depends only on tblRegistration_OtherInfo, so it can appear even
    ''' when that row is missing.
    ''' </summary>
    Public Sub GetDetails(ByVal AM As String)

        ' Looks up the numeric StudentID for this AM in the in-memory Students_ table; when no row
        ' matches, ElementAtOrDefault yields Nothing, which becomes 0.
        Dim StudentID As Integer = (From st In Students_
                                    Where st.Item("AM") = AM
                                    Select st.Item("StudentID")).ElementAtOrDefault(0)

        ' StudentChoices_ is filled lazily, on the first call that finds it still Nothing, so the
        ' query below always has a table to read.
        If IsNothing(StudentChoices_) Then CopyTableStudentChoices_()

        Dim lstChoices = (From sc In StudentChoices_
                          Where sc!StudentID = StudentID
                          Select sc!Choice).ToList

        ' The query is not materialised, so each FirstOrDefault call below runs it again against
        ' Students_.
        Dim qeryStudent = (From st In Students_
                           Where st.Item("AM") = AM
                           Select st!LastName, st!FirstName)

        '#########################
        'ΣΤΟΙΧΕΙΑ ΜΑΘΗΤΗ
        Dim str_Sql As String = "SELECT FatherName,MotherName,StMobNo,HomeAddress,PostalCode,TownVillage,HomeLandLine,F_WorkAddress,F_WorkPhone,F_MobPhone,M_WorkAddress,M_WorkPhone,M_MobPhone,DefaultTel,FatherLastName,MotherLastName,GuardianName,GuardianLastName,FatherCommunicationLanguage,MotherCommunicationLanguage,FatherHomeAddress,FatherTownVillage,FatherPostalCode,FatherHomePhone,MotherHomeAddress,MotherTownVillage,MotherPostalCode,MotherHomePhone,FatherLivingStatus,MotherLivingStatus,GuardianProperty,GuardianPhoneNumber FROM tblRegistration_Students WHERE AM='" & Replace(AM, "'", "''") & "'"
        Dim tblRegistration_Students_ As DataTable = RunSqlAccessR(str_Sql, -10, 0)

        str_Sql = "SELECT Guardian,ChildKeeper,ContactPerson,ContactNumber,ContactRelationship,StudentHealthProblems,StudentHealthProblems_Contact,PublicHelp_Any,PublicHelp_EEE,Facilities,OtherProblems FROM tblRegistration_OtherInfo WHERE AM='" & Replace(AM, "'", "''") & "'"
        Dim tblRegistration_OtherInfo_ As DataTable = RunSqlAccessR(str_Sql, -10, 0)

        ' Clearing first matters because every later step appends, and each heading's style
        ' offsets are measured from the current text length.
        rtbContactDetails.Text = ""

        ' Pattern used for every heading: remember the text length before appending, append, then
        ' select exactly that span and apply the font, so only the heading is restyled.
        Dim str As String = "Στοιχεία Μαθητή/τριας"
        Dim index As Integer = rtbContactDetails.Text.Length
        rtbContactDetails.AppendText(str)
        rtbContactDetails.Select(index, str.Length)
        rtbContactDetails.SelectionFont = New Font(rtbContactDetails.Font, FontStyle.Bold Or FontStyle.Underline)

        index = rtbContactDetails.Text.Length
        rtbContactDetails.AppendText(":")
        rtbContactDetails.AppendText(vbNewLine)

        rtbContactDetails.AppendText(vbTab)
        index = rtbContactDetails.Text.Length
        rtbContactDetails.AppendText("Ονοματεπώνυμο: ")
        rtbContactDetails.AppendText(qeryStudent.FirstOrDefault.FirstName)
        rtbContactDetails.AppendText(" ")
        rtbContactDetails.AppendText(qeryStudent.FirstOrDefault.LastName)
        rtbContactDetails.AppendText(vbNewLine)

        rtbContactDetails.AppendText(vbTab)
        rtbContactDetails.AppendText("Διεύθυνση Διαμονής: ")
        ' Without a registration row, the address label is left with no value. All parent and
        ' guardian sections are then skipped.
        If tblRegistration_Students_.Rows.Count > 0 Then
            rtbContactDetails.AppendText(tblRegistration_Students_.Rows(0).Item("HomeAddress").ToString)
            rtbContactDetails.AppendText(" ")
            rtbContactDetails.AppendText(tblRegistration_Students_.Rows(0).Item("PostalCode").ToString)
            rtbContactDetails.AppendText(" ")
            rtbContactDetails.AppendText(tblRegistration_Students_.Rows(0).Item("TownVillage").ToString)

            rtbContactDetails.AppendText(vbNewLine)

            rtbContactDetails.AppendText(vbTab)
            rtbContactDetails.AppendText("Σταθερό Τηλέφωνο: ")
            ' ToString turns DBNull into an empty string, so both a null and an empty field print
            ' the " - " placeholder.
            If tblRegistration_Students_.Rows(0).Item("HomeLandLine").ToString <> "" Then
                rtbContactDetails.AppendText(tblRegistration_Students_.Rows(0).Item("HomeLandLine"))
            Else
                rtbContactDetails.AppendText(" - ")
            End If

            rtbContactDetails.AppendText(vbTab)
            rtbContactDetails.AppendText("Κινητό Τηλέφωνο: ")
            If tblRegistration_Students_.Rows(0).Item("StMobNo").ToString <> "" Then
                rtbContactDetails.AppendText(tblRegistration_Students_.Rows(0).Item("StMobNo"))
            Else
                rtbContactDetails.AppendText(" - ")
            End If

            '##################
            'ΠΑΤΕΡΑΣ
            rtbContactDetails.AppendText(vbNewLine)
            rtbContactDetails.AppendText(vbNewLine)

            str = "Στοιχεία Πατέρα"
            index = rtbContactDetails.Text.Length
            rtbContactDetails.AppendText(str)
            rtbContactDetails.Select(index, str.Length)
            rtbContactDetails.SelectionFont = New Font(rtbContactDetails.Font, FontStyle.Bold Or FontStyle.Underline)

            ' A null status is treated as 1. Values 1 and 2 print the full father block, and 2
            ' also adds the italic note that he does not live with the family. Any other value,
            ' for example 3, prints only the red line saying the father has died.
            Dim FatherLivingStatus As Integer = 1
            If Not IsDBNull(tblRegistration_Students_.Rows(0).Item("FatherLivingStatus")) Then FatherLivingStatus = tblRegistration_Students_.Rows(0).Item("FatherLivingStatus")
            If FatherLivingStatus = 2 Or FatherLivingStatus = 1 Then
                If FatherLivingStatus = 2 Then
                    index = rtbContactDetails.Text.Length
                    str = " (Ο Πατέρας δεν μένει με την οικογένεια)"
                    rtbContactDetails.AppendText(str)
                    rtbContactDetails.Select(index, str.Length)
                    rtbContactDetails.SelectionFont = New Font(rtbContactDetails.Font, FontStyle.Italic)
                End If
                rtbContactDetails.AppendText(":")
                rtbContactDetails.AppendText(vbNewLine)

                rtbContactDetails.AppendText(vbTab)
                rtbContactDetails.AppendText("Ονοματεπώνυμο: ")
                rtbContactDetails.AppendText(tblRegistration_Students_.Rows(0).Item("FatherName").ToString)
                rtbContactDetails.AppendText(" ")
                rtbContactDetails.AppendText(tblRegistration_Students_.Rows(0).Item("FatherLastName").ToString)
                rtbContactDetails.AppendText(vbNewLine)

                rtbContactDetails.AppendText(vbTab)
                rtbContactDetails.AppendText("Διεύθυνση Εργασίας: ")
                If tblRegistration_Students_.Rows(0).Item("F_WorkAddress").ToString <> "" Then
                    rtbContactDetails.AppendText(tblRegistration_Students_.Rows(0).Item("F_WorkAddress"))
                Else
                    rtbContactDetails.AppendText(" - ")
                End If

                rtbContactDetails.AppendText(vbNewLine)
                rtbContactDetails.AppendText(vbTab)
                rtbContactDetails.AppendText("Σταθερό Τηλέφωνο: ")
                If tblRegistration_Students_.Rows(0).Item("FatherHomePhone").ToString <> "" Then
                    rtbContactDetails.AppendText(tblRegistration_Students_.Rows(0).Item("FatherHomePhone"))
                Else
                    rtbContactDetails.AppendText(" - ")
                End If

                rtbContactDetails.AppendText(vbTab)
                rtbContactDetails.AppendText("Κινητό Τηλέφωνο: ")
                If tblRegistration_Students_.Rows(0).Item("F_MobPhone").ToString <> "" Then
                    rtbContactDetails.AppendText(tblRegistration_Students_.Rows(0).Item("F_MobPhone"))
                    ' The " (SMS)" tag is added to the father's mobile only when DefaultTel is 2
                    ' or 5, and only when that mobile number is present. For example, DefaultTel =
                    ' 2 tags the father alone.
                    If Not IsDBNull(tblRegistration_Students_.Rows(0).Item("DefaultTel")) Then
                        If tblRegistration_Students_.Rows(0).Item("DefaultTel") = 2 Or tblRegistration_Students_.Rows(0).Item("DefaultTel") = 5 Then
                            rtbContactDetails.AppendText(" (SMS)")
                        End If
                    End If
                Else
                    rtbContactDetails.AppendText(" - ")
                End If

                rtbContactDetails.AppendText(vbTab)
                rtbContactDetails.AppendText("Τηλέφωνο Εργασίας: ")
                If tblRegistration_Students_.Rows(0).Item("F_WorkPhone").ToString <> "" Then
                    rtbContactDetails.AppendText(tblRegistration_Students_.Rows(0).Item("F_WorkPhone"))
                Else
                    rtbContactDetails.AppendText(" - ")
                End If

            Else
                ' In this branch no colon follows the heading; the red line goes on its own tabbed
                ' line.
                rtbContactDetails.AppendText(vbNewLine)
                rtbContactDetails.AppendText(vbTab)
                index = rtbContactDetails.Text.Length
                str = "Ο Πατέρας Απεβίωσε"
                rtbContactDetails.AppendText(str)
                rtbContactDetails.Select(index, str.Length)
                ' SelectionColor affects only the span just selected, so later appended text keeps
                ' the default colour.
                rtbContactDetails.SelectionColor = Color.Red
            End If

            ' ##################
            'ΜΗΤΕΡΑ ΜΑΘΗΤΗ
            rtbContactDetails.AppendText(vbNewLine)
            rtbContactDetails.AppendText(vbNewLine)

            str = "Στοιχεία Μητέρας"
            index = rtbContactDetails.Text.Length
            rtbContactDetails.AppendText(str)
            rtbContactDetails.Select(index, str.Length)
            rtbContactDetails.SelectionFont = New Font(rtbContactDetails.Font, FontStyle.Bold Or FontStyle.Underline)

            ' Same rule as for the father: a null status counts as 1, statuses 1 and 2 show the
            ' mother's details, and 2 adds the italic note. Any other value prints the red line
            ' saying the mother has died.
            Dim MotherLivingStatus As Integer = 1
            If Not IsDBNull(tblRegistration_Students_.Rows(0).Item("MotherLivingStatus")) Then MotherLivingStatus = tblRegistration_Students_.Rows(0).Item("MotherLivingStatus")
            If MotherLivingStatus = 2 Or MotherLivingStatus = 1 Then
                If MotherLivingStatus = 2 Then
                    index = rtbContactDetails.Text.Length
                    str = " (Η Μητέρα δεν μένει με την οικογένεια)"
                    rtbContactDetails.AppendText(str)
                    rtbContactDetails.Select(index, str.Length)
                    rtbContactDetails.SelectionFont = New Font(rtbContactDetails.Font, FontStyle.Italic)
                End If
                rtbContactDetails.AppendText(":")
                rtbContactDetails.AppendText(vbNewLine)

                rtbContactDetails.AppendText(vbTab)
                rtbContactDetails.AppendText("Ονοματεπώνυμο: ")
                rtbContactDetails.AppendText(tblRegistration_Students_.Rows(0).Item("MotherName").ToString)
                rtbContactDetails.AppendText(" ")
                rtbContactDetails.AppendText(tblRegistration_Students_.Rows(0).Item("MotherLastName").ToString)
                rtbContactDetails.AppendText(vbNewLine)

                rtbContactDetails.AppendText(vbTab)
                rtbContactDetails.AppendText("Διεύθυνση Εργασίας: ")
                If tblRegistration_Students_.Rows(0).Item("M_WorkAddress").ToString <> "" Then
                    rtbContactDetails.AppendText(tblRegistration_Students_.Rows(0).Item("M_WorkAddress"))
                Else
                    rtbContactDetails.AppendText(" - ")
                End If

                rtbContactDetails.AppendText(vbNewLine)
                rtbContactDetails.AppendText(vbTab)
                rtbContactDetails.AppendText("Σταθερό Τηλέφωνο: ")
                If tblRegistration_Students_.Rows(0).Item("MotherHomePhone").ToString <> "" Then
                    rtbContactDetails.AppendText(tblRegistration_Students_.Rows(0).Item("MotherHomePhone"))
                Else
                    rtbContactDetails.AppendText(" - ")
                End If

                rtbContactDetails.AppendText(vbTab)
                rtbContactDetails.AppendText("Κινητό Τηλέφωνο: ")
                If tblRegistration_Students_.Rows(0).Item("M_MobPhone").ToString <> "" Then
                    rtbContactDetails.AppendText(tblRegistration_Students_.Rows(0).Item("M_MobPhone"))
                    If Not IsDBNull(tblRegistration_Students_.Rows(0).Item("DefaultTel")) Then
                        ' Mother's mobile gets " (SMS)" for DefaultTel 3 or 5. A value of 5
                        ' therefore tags both parents' mobiles, while 2 or 3 tags only one.
                        If tblRegistration_Students_.Rows(0).Item("DefaultTel") = 3 Or tblRegistration_Students_.Rows(0).Item("DefaultTel") = 5 Then
                            rtbContactDetails.AppendText(" (SMS)")
                        End If
                    End If
                Else
                    rtbContactDetails.AppendText(" - ")
                End If

                rtbContactDetails.AppendText(vbTab)
                rtbContactDetails.AppendText("Τηλέφωνο Εργασίας: ")
                If tblRegistration_Students_.Rows(0).Item("M_WorkPhone").ToString <> "" Then
                    rtbContactDetails.AppendText(tblRegistration_Students_.Rows(0).Item("M_WorkPhone"))
                Else
                    rtbContactDetails.AppendText(" - ")
                End If

            Else
                rtbContactDetails.AppendText(vbNewLine)
                rtbContactDetails.AppendText(vbTab)
                index = rtbContactDetails.Text.Length
                str = "Η Μητέρα Απεβίωσε"
                rtbContactDetails.AppendText(str)
                rtbContactDetails.Select(index, str.Length)
                rtbContactDetails.SelectionColor = Color.Red
            End If

            '##################
            'ΚΗΔΕΜΟΝΑΣ
            If tblRegistration_Students_.Rows(0).Item("GuardianName").ToString <> "" Then
                rtbContactDetails.AppendText(vbNewLine)
                rtbContactDetails.AppendText(vbNewLine)

                str = "Στοιχεία Κηδεμόνα"
                index = rtbContactDetails.Text.Length
                rtbContactDetails.AppendText(str)
                rtbContactDetails.Select(index, str.Length)
                rtbContactDetails.SelectionFont = New Font(rtbContactDetails.Font, FontStyle.Bold Or FontStyle.Underline)

                rtbContactDetails.AppendText(" " & "(στην περίπτωση που είναι άλλος από τους γονείς)")

                rtbContactDetails.AppendText(":")
                rtbContactDetails.AppendText(vbNewLine)
                rtbContactDetails.AppendText(vbTab)
                rtbContactDetails.AppendText("Ονοματεπώνυμο: ")
                ' GuardianName is appended without ToString; the test above already guarantees it
                ' holds text.
                rtbContactDetails.AppendText(tblRegistration_Students_.Rows(0).Item("GuardianName"))
                rtbContactDetails.AppendText(" ")
                rtbContactDetails.AppendText(tblRegistration_Students_.Rows(0).Item("GuardianLastName").ToString)
                rtbContactDetails.AppendText(vbNewLine)
                rtbContactDetails.AppendText(vbTab)
                rtbContactDetails.AppendText("Ιδιότητα: ")
                rtbContactDetails.AppendText(tblRegistration_Students_.Rows(0).Item("GuardianProperty").ToString)
                rtbContactDetails.AppendText(vbNewLine)

                rtbContactDetails.AppendText(vbTab)
                rtbContactDetails.AppendText("Τηλέφωνο: ")
                rtbContactDetails.AppendText(tblRegistration_Students_.Rows(0).Item("GuardianPhoneNumber").ToString)

            End If

        End If

        '##################
        'ΆΜΕΣΗ ΑΝΑΓΚΗ
        Dim qryContactPerson = From ot In tblRegistration_OtherInfo_
                Where ot.Item("ContactPerson").ToString <> ""
                Select ContactPerson = ot!ContactPerson, ContactNumber = ot!ContactNumber, ContactRelationship = ot!ContactRelationship

        ' Count runs the filter once, and the For Each loop below runs it again. Rows whose
        ' ContactPerson is null or empty are excluded both times.
        If qryContactPerson.Count > 0 Then

            rtbContactDetails.AppendText(vbNewLine)
            rtbContactDetails.AppendText(vbNewLine)

            str = "Στοιχεία Άμεσης Ανάγκης"
            index = rtbContactDetails.Text.Length
            rtbContactDetails.AppendText(str)
            rtbContactDetails.Select(index, str.Length)
            rtbContactDetails.SelectionFont = New Font(rtbContactDetails.Font, FontStyle.Bold Or FontStyle.Underline)

            index = rtbContactDetails.Text.Length
            str = " (στην περίπτωση που δεν είναι δυνατή η επικοινωνία με τους γονείς)"
            rtbContactDetails.AppendText(str)
            rtbContactDetails.Select(index, str.Length)
            rtbContactDetails.SelectionFont = New Font(rtbContactDetails.Font, FontStyle.Italic)

            rtbContactDetails.AppendText(":")
            ' Each qualifying OtherInfo row adds its own name, relationship and phone block, one
            ' after another under the single heading.
            For Each st In qryContactPerson
                rtbContactDetails.AppendText(vbNewLine)
                rtbContactDetails.AppendText(vbTab)
                rtbContactDetails.AppendText("Ονοματεπώνυμο: ")
                rtbContactDetails.AppendText(st.ContactPerson)
                rtbContactDetails.AppendText(vbNewLine)
                rtbContactDetails.AppendText(vbTab)
                rtbContactDetails.AppendText("Ιδιότητα: ")
                rtbContactDetails.AppendText(st.ContactRelationship.ToString)
                rtbContactDetails.AppendText(vbNewLine)
                rtbContactDetails.AppendText(vbTab)
                rtbContactDetails.AppendText("Τηλέφωνο: ")
                rtbContactDetails.AppendText(st.ContactNumber.ToString)

            Next

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the details pane for whichever grid row is now current. It returns with the pane
    ''' empty when no row is current, for example while the grid is being cleared or refilled.
    ''' </summary>
    Private Sub DgvStudents_SelectionChanged(sender As Object, e As EventArgs) Handles dgvStudents.SelectionChanged
        rtbContactDetails.Text = ""

        If IsNothing(dgvStudents.CurrentRow) Then Return

        ' The AM is read from the grid column named "ΑΜ" as an Integer and converted back to a
        ' string when passed to GetDetails.
        Dim AM As Integer = dgvStudents.CurrentRow.Cells("ΑΜ").Value
        Dim StudentID As Integer = dgvStudents.CurrentRow.Cells("StudentID").Value

        ' Deferred query over the current teacher's extra duties. Only its first dtType is used
        ' below, and a teacher with no duty row matches neither 1 nor 16.
        Dim ExtraDutyType_ = From ExtraDuty In tblExtraDuties_
                             Where ExtraDuty!dtTeacherName = TeacherName
                             Select ExtraDuty!dtType

        rtbContactDetails.Text = ""

        ' VB's Or evaluates every operand, so the duty query runs twice even when the privilege
        ' test alone already passes. For users who fail all three tests the pane simply stays
        ' empty.
        If UserPrivilages() < 4 Or ExtraDutyType_.FirstOrDefault = 1 Or ExtraDutyType_.FirstOrDefault = 16 Then

            GetDetails(AM)

        End If

        ' The combo is synced only after it has items, and only when its value differs, so an
        ' unchanged StudentID is never reassigned.
        If cbPun_Students.Items.Count > 0 Then

            If cbPun_Students.SelectedValue <> StudentID Then
                cbPun_Students.SelectedValue = StudentID
            End If

        End If
    End Sub

    ''' <summary>
    ''' Accepts text split on single spaces as: a number, one of the four period or day words,
    ''' "αποβολή", and optionally "με αναστολή". For example, "3 περίοδοι αποβολή με αναστολή"
    ''' passes. With exactly five words, the last two must be "με αναστολή"; any other word count of
    ''' three or more passes that step.
    ''' </summary>
    Private Sub txtPun_Other_TextChanged(sender As Object, e As EventArgs) Handles txtPun_Other.TextChanged
        Dim IsOK As Boolean = False
        Dim str() As String = Split(txtPun_Other.Text, " ")
        If str.Length > 2 Then
            If IsNumeric(str(0)) Then
                If str(2) = "αποβολή" Then
                    If str(1) = "περίοδος" Or str(1) = "περίοδοι" Or str(1) = "μέρες" Or str(1) = "μέρα" Then
                        If str.Count = 5 Then
                            If (str(3) = "με" And str(4) = "αναστολή") Then IsOK = True
                        Else
                            IsOK = True
                        End If
                    End If
                End If

            End If

            If IsOK Then
                ' Items are located by their visible text, so the expulsion item is checked and
                ' the "other" item is unchecked without relying on their positions in the list.
                chklbPunishment.SetItemCheckState(chklbPunishment.Items.IndexOf("Αποβολή"), CheckState.Checked)
                chklbPunishment.SetItemCheckState(chklbPunishment.Items.IndexOf("Άλλο"), CheckState.Unchecked)

                cbPun_No.Text = 1
                ' Singular and plural unit words are folded into the combined forms shown in
                ' cbPun_PerDay. For example, "2 μέρες αποβολή" gives "μέρα(ες) αποβολή" with
                ' "χωρίς αναστολή" and count 2.
                If str(1) = "περίοδος" Or str(1) = "περίοδοι" Then str(1) = "περίοδος(οι)"
                If str(1) = "μέρα" Or str(1) = "μέρες" Then str(1) = "μέρα(ες)"
                cbPun_PerDay.Text = str(1) & " " & str(2)
                If str.Count = 5 Then
                    cbPun_SusPar.Text = str(3) & " " & str(4)
                Else
                    cbPun_SusPar.Text = "χωρίς αναστολή"
                End If

                ' FindString matches by prefix, so the number is added as a new item only when no
                ' existing item starts with it; the text is then set to the typed number.
                If cbPun_No.FindString(Val(str(0))) = -1 Then cbPun_No.Items.Add(str(0))
                cbPun_No.Text = str(0)
                ' Clearing the box raises TextChanged again. That call finds fewer than three
                ' words and leaves the controls as just set.
                txtPun_Other.Text = ""
            End If

        End If
    End Sub

End Class
