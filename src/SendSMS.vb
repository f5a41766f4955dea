' Sends SMS messages through one of several HTTP or web-service providers and records what was
' sent. SendSMSToTeacher reads the default provider name from tblSMS, resolves each recipient with
' GetTelephone, and hands the number to the send sub chosen by that name's position in
' SMS_Providers. Every send sub first runs PhoneNumbersHasErrors, then loads its own credentials
' from tblSMS, posts one request or a series of batches, and parses the reply. It reports through
' message boxes, or, when bAuto is True, silently with some failures written to
' tblMessageAutoSMSErrorLog. Successful sends go to ArchiveSMS, which writes tblMessage and
' tblMessageRecepient rows naming each number's owners, all lookups sharing the cached tables
' tblUsers_, Teachers_ and tblStudentTelephones_.
Imports System.Text
Imports System.Text.RegularExpressions

Module SendSMS

    ''' <summary>
    ''' The order of these names matters. SendSMSToTeacher maps positions 0 to 5 onto the send subs,
    ''' and each send sub finds its credential row in tblSMS by the entry at its own position. The
    ''' smsProviderName values stored in tblSMS must therefore equal these strings exactly.
    ''' Reordering or inserting an entry changes which sub runs for a stored provider name.
    ''' </summary>
    Public SMS_Providers() As String = {"Cyta", "Microsat", "easysmscy", "GTDIGITAL", "WebSMS", "sendmesms"}
    ''' <summary>
    ''' Returns one phone number for a list entry by querying the database directly, not the cached
    ''' tables GetTelephone uses. A teacher whose FullName equals ItemText and who has a non-empty
    ''' TeMobile wins. Otherwise the student row keyed by the leading part of ItemText supplies the
    ''' number from column SelectedPhone, where 0 means use the stored PreferredPhone. Returns an
    ''' empty string when neither query finds a row.
    ''' </summary>
    Function GetTelephoneFromDatabase(ItemText As String, SelectedPhone As Integer) As String
        Dim RetVal As String = ""


        ' Single quotes in ItemText are doubled so that a name containing an apostrophe stays
        ' inside the SQL string literal.
        Dim SQL As String = "SELECT userPMP, FullName, userSpecialty, userPrivilages, TeMobile AS TeacherPhone" &
                            " FROM tblUsers JOIN Teachers on userPMP=PMP" &
                            " WHERE TeMobile<>''" &
                            " AND FullName='" & Replace(ItemText, "'", "''") & "'" &
                            " ORDER BY FullName"

        Dim dt_Users_Teachers As DataTable
        dt_Users_Teachers = RunSqlAccessR(SQL, -10, 0)

        Dim AM As String
        ' InStr is 1-based and Left takes that many characters, so the space itself is kept: "1234
        ' Name" has its space at position 5 and gives "1234 ". With no space InStr returns 0 and
        ' AM is empty.
        AM = Left(ItemText, InStr(ItemText, " "))

        SQL = "SELECT AM, StMobNo AS StudentPhone,F_MobPhone AS FatherPhone, M_MobPhone AS MotherPhone,DefaultTel AS PreferredPhone" &
              " FROM tblRegistration_Students" &
              " WHERE AM='" & Replace(AM, "'", "''") & "'"
        Dim dt_Telephones As DataTable
        dt_Telephones = RunSqlAccessR(SQL, -10, 0)

        If dt_Users_Teachers.Rows.Count > 0 Then
            'by default is the teacher phone
            RetVal = dt_Users_Teachers.Rows(0)("TeacherPhone")
        ElseIf dt_Telephones.Rows.Count > 0 Then
            'if param is 0 takes preferred phone
            If SelectedPhone = 0 Then
                SelectedPhone = dt_Telephones.Rows(0)("PreferredPhone")
            End If
            ' SelectedPhone is used as a column position in the SELECT: 0 AM, 1 StudentPhone, 2
            ' FatherPhone, 3 MotherPhone, 4 PreferredPhone. With SelectedPhone 0 and a stored
            ' PreferredPhone of 2, the father's number is returned.
            RetVal = dt_Telephones.Rows(0)(SelectedPhone)
        End If

        Return RetVal
    End Function
    ''' <summary>
    ''' Sends SmsMessage(i) to TeacherRecipients(i), one recipient at a time, so the arrays are
    ''' parallel and SmsMessage needs at least as many entries. Each name is resolved with
    ''' GetTelephone using SelectedPhone 4, the same value the owner lookups use to tag teacher
    ''' rows. The default provider is read once, before the loop, and applies to every recipient.
    ''' </summary>
    Function SendSMSToTeacher(TeacherRecipients As String(), SmsMessage As String()) As Integer
        Dim SQL As String

        'Error Code:
        '0 = sms has been sent
        '1 = error send sms
        '2 = some telephones compromised

        'Retrieve SMS Provider
        SQL = "SELECT smsProviderName FROM tblSMS" _
                                & " Where smsProviderDefault=1"
        '-10 refer to connection Where MessagesII
        Dim dt_SMSProviders As DataTable
        dt_SMSProviders = RunSqlAccessR(SQL, -10, 0)
        ' No row with smsProviderDefault=1 means nothing can be sent, so 1 is returned before any
        ' phone lookup.
        If dt_SMSProviders.Rows.Count = 0 Then
            MsgBox("Δεν έχει ρυθμιστεί παροχέας αποστολής μηνυμάτων. παρακαλώ επικοινωνήστε με το διαχειριστή του συστήματος." & vbNewLine &
           "Το μήνυμα δεν έχει σταλεί.", vbOKOnly + MsgBoxStyle.Information, "Αποτυχία αποστολής μηνύματος")
            Return 1
        End If
        ' When more than one row is flagged as default, only the first row returned is used.
        Dim SMSProvider As String = dt_SMSProviders.Rows(0)("smsProviderName")

        Dim SmsSent As Boolean = False
        Dim SomeTelephonesIsntSent As Boolean = False
        ' Count() here is the LINQ extension on the array. An empty array skips the loop, leaves
        ' SmsSent False and returns 1.
        For iter As Integer = 0 To TeacherRecipients.Count() - 1
            Dim tPhone As String = TeacherRecipients(iter)
            Dim SelectedPhone As Integer = 4
            ' GetTelephone returns a single string. Wrapping it in a one-element array matches the
            ' String() parameter of the send subs, and Contains("") below is then True exactly
            ' when no number was found.
            Dim tempTeacherPhone() As String = {GetTelephone(tPhone, SelectedPhone)}
            'Execute send message if teacher has telephone
            If Not tempTeacherPhone.Contains("") Then

                Dim SendErrors As Boolean = False
                ' bAuto is passed as False, so each sub reports through message boxes. SendErrors
                ' is passed ByRef so the sub can flag a failure back to this loop.
                Select Case SMSProvider
                    '"Cyta", "Microsat", "easysmscy", "GTDIGITAL", "WebSMS", "sendmesms"
                    Case SMS_Providers(0)
                        SendSMSCyta(tempTeacherPhone, SmsMessage(iter), SelectedPhone, False, SendErrors)
                    Case SMS_Providers(1)
                        SendSMSmicrosms(tempTeacherPhone, SmsMessage(iter), SelectedPhone, False, SendErrors)
                    Case SMS_Providers(2)
                        SendSMSeasysmscy(tempTeacherPhone, SmsMessage(iter), SelectedPhone, False, SendErrors)
                    Case SMS_Providers(3)
                        SendSMSgtDigital(tempTeacherPhone, SmsMessage(iter), SelectedPhone, False, SendErrors)
                    Case SMS_Providers(4)
                        SendSMSWebSMS(tempTeacherPhone, SmsMessage(iter), SelectedPhone, False, SendErrors)
                    Case SMS_Providers(5)
                        SendSMSsendmesms(tempTeacherPhone, SmsMessage(iter), SelectedPhone, False, SendErrors)
                    Case Else
                        MsgBox("Δεν έχει ρυθμιστεί παροχέας αποστολής μηνυμάτων. παρακαλώ επικοινωνήστε με το διαχειριστή του συστήματος." & vbNewLine &
           "Το μήνυμα δεν έχει σταλεί.", vbOKOnly + MsgBoxStyle.Information, "Αποτυχία αποστολής μηνύματος")
                        ' SMSProvider is fixed for the whole loop, so this branch is reached at
                        ' the first recipient that has a number, before anything has been sent.
                        Return 1 ' "SMSProvider name is not implemented."
                End Select
                ' This box appears once for each recipient that had a number, after whatever box
                ' the send sub showed, whatever the result.
                MsgBox("Τέλος Αποστολής μηνύματος.", MsgBoxStyle.Information, "Αποστολή SMS")

                ' SmsSent records that a provider sub reported no error. A recipient whose send
                ' reported an error counts as not sent.
                If SendErrors Then
                    SomeTelephonesIsntSent = True
                Else
                    SmsSent = True
                End If

            Else
                ' A recipient without a number counts the same as a failed send when choosing the
                ' return code.
                SomeTelephonesIsntSent = True
            End If
        Next

        ' Three recipients, one without a number and two sent without error, give SmsSent True and
        ' SomeTelephonesIsntSent True, so 2 is returned. If every send failed, SmsSent stays False
        ' and 1 is returned even when the recipients had numbers.
        If SmsSent Then
            If SomeTelephonesIsntSent Then
                Return 2 '"Success, Some recipients telephones (teachers without phone) are ignored."
            Else
                Return 0 ' "Success, all recipients have reveiced the sms."
            End If
        Else
            Return 1 ' "Failure"
        End If

    End Function

    ''' <summary>
    ''' Resolves a list entry to a phone string from the cached tables tblUsers_, Teachers_ and
    ''' tblStudentTelephones_ instead of querying the database. A teacher whose FullName equals
    ''' ItemText and who has a non-empty TeMobile takes precedence over any student match. For
    ''' students, SelectedPhone picks the column, 0 defers to the stored PreferredPhone, and 5 joins
    ''' the father's and mother's numbers. Returns an empty string when nothing matches.
    ''' </summary>
    Function GetTelephone(ItemText As String, SelectedPhone As Integer) As String
        Dim RetVal As String = ""

        ' tblStudentTelephones_ is filled on first use and then reused. This file only refills it
        ' when it is Nothing.
        If IsNothing(tblStudentTelephones_) Then CopyTableStudentTelephones_()

        ' The IsDBNull test is joined with AndAlso so the <> comparison never sees a DBNull, which
        ' would throw. The FullName test uses And and is evaluated for every joined row. Teachers
        ' sharing one FullName all sort equal, so Order By does not decide which of them is taken.
        Dim Users_Teachers = From User In tblUsers_
                   Join Teacher In Teachers_
                   On User.Item("UserPMP") Equals Teacher.Item("PMP")
                   Where (Not IsDBNull(User.Item("TeMobile")) AndAlso User.Item("TeMobile") <> "") And Teacher.Item("FullName") = ItemText
                   Order By Teacher.Item("FullName")
                   Select userPMP = User.Item("userPMP"),
               FullName = Teacher.Item("FullName"),
               userSpecialty = User.Item("userSpecialty"),
               userPrivilages = User.Item("userPrivilages"),
               TeMobile = User.Item("TeMobile")

        Dim dt_Users_Teachers As New DataTable
        dt_Users_Teachers.Columns.Add("userPMP", Type.GetType("System.String"))
        dt_Users_Teachers.Columns.Add("FullName", Type.GetType("System.String"))
        dt_Users_Teachers.Columns.Add("userSpecialty", Type.GetType("System.String"))
        ' userPrivilages is typed Int32, so a cached value that cannot convert to an integer makes
        ' the assignment into the row throw.
        dt_Users_Teachers.Columns.Add("userPrivilages", Type.GetType("System.Int32"))
        dt_Users_Teachers.Columns.Add("TeMobile", Type.GetType("System.String"))

        For Each TeacherUser In Users_Teachers
            Dim row As DataRow = dt_Users_Teachers.NewRow()
            row("userPMP") = TeacherUser.userPMP
            row("FullName") = TeacherUser.FullName
            row("userSpecialty") = TeacherUser.userSpecialty
            row("userPrivilages") = TeacherUser.userPrivilages
            row("TeMobile") = TeacherUser.TeMobile
            dt_Users_Teachers.Rows.Add(row)
        Next

        Dim StudentAM As String
        ' Takes the characters before the first space: "1234 Name" has its space at position 5, so
        ' Left takes 4 and gives "1234". With no space the length is 0 and StudentAM is empty.
        StudentAM = Left(ItemText, If(InStr(ItemText, " ") > 0, InStr(ItemText, " ") - 1, 0))

        ' The phone columns go through ToString so a DBNull becomes an empty string.
        ' PreferredPhone keeps its stored type because it is later used as a column position.
        Dim Telephones = (From Phone In tblStudentTelephones_
                  Where Phone("AM") = StudentAM
                  Select AM = Phone("AM"),
               StudentPhone = Phone("StudentPhone").ToString(),
               FatherPhone = Phone("FatherPhone").ToString(),
               MotherPhone = Phone("MotherPhone").ToString(),
               PreferredPhone = Phone("PreferredPhone"))

        Dim dt_Telephones As New DataTable
        dt_Telephones.Columns.Add("AM", Type.GetType("System.String"))
        dt_Telephones.Columns.Add("StudentPhone", Type.GetType("System.String"))
        dt_Telephones.Columns.Add("FatherPhone", Type.GetType("System.String"))
        dt_Telephones.Columns.Add("MotherPhone", Type.GetType("System.String"))
        ' The column order AM, StudentPhone, FatherPhone, MotherPhone, PreferredPhone is relied on
        ' below, where SelectedPhone picks a column by position.
        dt_Telephones.Columns.Add("PreferredPhone", Type.GetType("System.Int32"))

        For Each Phone In Telephones
            Dim row As DataRow = dt_Telephones.NewRow()
            row("AM") = Phone.AM
            row("StudentPhone") = Phone.StudentPhone
            row("FatherPhone") = Phone.FatherPhone
            row("MotherPhone") = Phone.MotherPhone
            row("PreferredPhone") = Phone.PreferredPhone
            dt_Telephones.Rows.Add(row)
        Next

        ' The teacher match is checked first, so an entry that matches both a teacher name and a
        ' student AM returns the teacher's number.
        If dt_Users_Teachers.Rows.Count > 0 Then
            'by default is the teacher phone
            RetVal = dt_Users_Teachers.Rows(0)("TeMobile")
        ElseIf dt_Telephones.Rows.Count > 0 Then
            'if param is 0 takes preferred phone
            If SelectedPhone = 0 Then
                ' The stored PreferredPhone replaces 0, so that value is itself read as a column
                ' position, for example 2 for the father and 3 for the mother.
                SelectedPhone = dt_Telephones.Rows(0)("PreferredPhone")
            End If
            ' With 5, father "99111111" and mother "99222222" give "99111111,99222222". An empty
            ' father gives just the mother's number, and an empty mother leaves the father's
            ' number followed by a comma.
            If SelectedPhone = 5 Then
                RetVal = dt_Telephones.Rows(0)(2)
                If RetVal <> "" Then
                    RetVal += "," + dt_Telephones.Rows(0)(3)
                Else
                    RetVal = dt_Telephones.Rows(0)(3)
                End If

            Else
                RetVal = dt_Telephones.Rows(0)(SelectedPhone)
            End If

        End If


        Return RetVal
    End Function
    ''' <summary>
    ''' Lists the display names of the people whose records hold MobilePhone, for the error box
    ''' built by PhoneNumbersHasErrors. A single UNION query finds student rows where the number is
    ''' the student's, father's or mother's, plus tblUsers rows where it is TeMobile, tagged with
    ''' PreferredPhone 4. An empty MobilePhone returns an empty list without querying.
    ''' </summary>
    Private Function GetTelephoneOwners(MobilePhone As String, SelectedPhone As Integer) As List(Of String)
        Dim RetVal As New List(Of String)
        Dim SQL As String
        Dim dt As DataTable

        If MobilePhone <> "" Then
            Dim SafePhone As String = Replace(MobilePhone, "'", "''")
            'retrieve students/teacher/parents with the specific telephone and add to the errors msg
            SQL = "SELECT AM, StMobNo AS StudentPhone,F_MobPhone AS FatherPhone, M_MobPhone AS MotherPhone, '' AS TeacherPhone,DefaultTel AS PreferredPhone" &
                  " FROM tblRegistration_Students" &
                  " WHERE StMobNo='" & SafePhone & "'" &
                  " OR F_MobPhone='" & SafePhone & "'" &
                  " OR M_MobPhone='" & SafePhone & "'" &
                    "UNION SELECT userPMP AS AM , '' AS StudentPhone,'' AS FatherPhone, '' AS MotherPhone, TeMobile AS TeacherPhone,4 AS PreferredPhone" &
                  " FROM tblUsers" &
                  " WHERE TeMobile='" & SafePhone & "'"
            ' Every UNION row has the same six columns in the order AM, StudentPhone, FatherPhone,
            ' MotherPhone, TeacherPhone, PreferredPhone. itm(itm("PreferredPhone")) below relies
            ' on this order, so a preferred value of 4 reads TeacherPhone.
            dt = RunSqlAccessR(SQL, -10, 0)
            For Each itm As DataRow In dt.Rows
                ' A student is named only when SelectedPhone says the number came from the column
                ' that holds it. With SelectedPhone 2 and a row whose FatherPhone equals the
                ' number, that AM's student is added as "Class AM LastName FirstName".
                ' SelectedPhone 4 or 5 passes none of these tests, so with those values only rows
                ' tagged 4 add names.
                If (SelectedPhone = 2 And MobilePhone = itm("FatherPhone").ToString()) Or
                   (SelectedPhone = 3 And MobilePhone = itm("MotherPhone").ToString()) Or
                   (SelectedPhone = 1 And MobilePhone = itm("StudentPhone").ToString()) Or
                   (SelectedPhone = 0 And MobilePhone = itm(itm("PreferredPhone")).ToString()) Then
                    ' AM is written into the SQL unquoted, as a number.
                    SQL = "SELECT AM, LastName, FirstName, Class" &
                          " FROM Students" &
                          " WHERE AM = " & itm("AM")
                    Dim dt_Students As DataTable
                    dt_Students = RunSqlAccessR(SQL, -10, 0)
                    If dt_Students.Rows.Count > 0 Then
                        RetVal.Add(dt_Students.Rows(0)("Class") & " " &
                                   dt_Students.Rows(0)("AM") & " " &
                                   dt_Students.Rows(0)("LastName") & " " &
                                   dt_Students.Rows(0)("FirstName"))
                    End If

                End If

                ' 4 marks rows from the tblUsers half of the UNION, and the name comes from
                ' Teachers by PMP. This test is separate from the one above, so a teacher row
                ' matched through SelectedPhone 0 is looked up in both Students and Teachers.
                If itm("PreferredPhone") = 4 Then
                    SQL = "SELECT FullName" &
                          " FROM Teachers" &
                          " WHERE PMP='" & itm("AM") & "'"
                    Dim dt_Teachers As DataTable
                    dt_Teachers = RunSqlAccessR(SQL, -10, 0)
                    If dt_Teachers.Rows.Count > 0 Then
                        RetVal.Add(dt_Teachers.Rows(0)("FullName"))
                    End If

                End If
            Next
        End If


        Return RetVal
    End Function
    ''' <summary>
    ''' Checks the numbers before any provider call and shows every problem in one box. Returns True
    ''' when the send must be abandoned. A valid number is exactly eight digits starting with 9.
    ''' Each failed rule adds its own message, one line per owner found by GetTelephoneOwners or a
    ''' single unnamed line, so one number can produce several lines. An empty array is itself an
    ''' error.
    ''' </summary>
    Private Function PhoneNumbersHasErrors(MobilePhones As String(), SelectedPhone As Integer) As Boolean
        Dim RetVal As Boolean = False
        Dim ErrorMsgs As New List(Of String)
        Dim PossibleUsers As New List(Of String)
        If MobilePhones.Count = 0 Then
            RetVal = True
            ErrorMsgs.Add(" Δεν υπάρχουν έγκυροι αριθμοί τηλεφώνου" + vbNewLine)
        End If

        ' For "8123456a" the length rule passes, the first character fails the 9 rule, and the
        ' letter fails the digit rule, giving two messages. For an empty string the length rule
        ' adds a too-short message, the 9 rule is skipped because Length is 0, and the digit rule
        ' fails. No owners are found for it because GetTelephoneOwners ignores empty input.
        For Each MobilePhone As String In MobilePhones
            'κελευει τους οι αριθμοι τηλεφωνου να περιεχουν ακριβως 8 χαρακτηρες με ερευνα αυτων που δεν ανταποκρινονται στο δικαιο
            'και παραθεση ονοματων με το /η αριθμο ο οποιος υπαρχει στη βαση σε εγγραφη μαθητη πατερα μητερα καθηγητα
            If MobilePhone.Length <> 8 Then
                RetVal = True
                ' The longer and shorter tests sit inside the length branch as separate Ifs, and
                ' only one of them can be true for a given number.
                If MobilePhone.Length > 8 Then
                    PossibleUsers = GetTelephoneOwners(MobilePhone, SelectedPhone)
                    If PossibleUsers.Count = 0 Then
                        ErrorMsgs.Add("   " + MobilePhone + " " + " Υπάρχουν περισσότεροι από 8 αριθμοί" + vbNewLine)
                    Else
                        For Each strUser In PossibleUsers
                            ErrorMsgs.Add("   " + MobilePhone +
                                          " " + strUser + " Υπάρχουν περισσότεροι από 8 αριθμοί" + vbNewLine)
                        Next
                    End If
                End If
                If MobilePhone.Length < 8 Then
                    PossibleUsers = GetTelephoneOwners(MobilePhone, SelectedPhone)
                    If PossibleUsers.Count = 0 Then
                        ErrorMsgs.Add("   " + MobilePhone + " " + " Υπάρχουν λιγότεροι από 8 αριθμοί" + vbNewLine)
                    Else
                        For Each strUser In PossibleUsers
                            ErrorMsgs.Add("   " + MobilePhone +
                                          " " + strUser + " Υπάρχουν λιγότεροι από 8 αριθμοί" + vbNewLine)
                        Next
                    End If
                End If
            End If
            'κελευει τους οι αριθμοι τηλεφωνου να ξεκινουν με 9 με ερευνα αυτων που δεν τηρουν το κανονα αυτο  με ιδια διαδικασια
            If MobilePhone.Length > 0 Then
                ' Val reads the first character as a number. A letter or symbol gives 0, so it
                ' fails this test as well.
                If Val(Left(MobilePhone, 1)) <> 9 Then
                    RetVal = True
                    PossibleUsers = GetTelephoneOwners(MobilePhone, SelectedPhone)
                    If PossibleUsers.Count = 0 Then
                        ErrorMsgs.Add("   " + MobilePhone + " " + " Ο Αριθμός Τηλεφώνου ΔΕΝ ξεκινά από 9" + vbNewLine)
                    Else
                        For Each strUser In PossibleUsers
                            ErrorMsgs.Add("   " + MobilePhone +
                                  " " + strUser + " Ο Αριθμός Τηλεφώνου ΔΕΝ ξεκινά από 9" + vbNewLine)
                        Next

                    End If
                End If
            End If
            ' elegxo ean periexei gramma
            If Not Regex.IsMatch(MobilePhone, "\A[0-9]+\z") Then
                ' \A and \z anchor the whole string, so any non-digit anywhere, including a
                ' leading + or a space, fails. An empty string fails because + needs at least one
                ' digit.
                RetVal = True
                PossibleUsers = GetTelephoneOwners(MobilePhone, SelectedPhone)
                If PossibleUsers.Count = 0 Then
                    ErrorMsgs.Add("   " + MobilePhone + " " + " Ο Αριθμός Τηλεφώνου περιέχει χαρακτήρες που δεν είναι έγκυροι" + vbNewLine)
                Else
                    For Each strUser In PossibleUsers
                        ErrorMsgs.Add("   " + MobilePhone +
                                      " " + strUser + " Ο Αριθμός Τηλεφώνου περιέχει χαρακτήρες που δεν είναι έγκυροι" + vbNewLine)
                    Next

                End If
            End If

        Next

        If RetVal Then
            'prepare msg for error
            Dim msgError As String = ""
            Dim ManyErrRecipients As Boolean = False

            For Each strErr As String In ErrorMsgs
                ' IndexOf returns the first position of an equal string. A message repeated later
                ' in the list therefore counts at its earlier index and is shown again. Otherwise
                ' only the first ten messages are shown, and the rest become "...".
                If ErrorMsgs.IndexOf(strErr) < 10 Then
                    msgError += strErr
                Else
                    ManyErrRecipients = True
                End If
            Next
            If ManyErrRecipients Then msgError += "..."
            ' The count is the number of messages, not of distinct numbers, since one number can
            ' add several.
            MsgBox("Υπάρχουν λάθη σε " & ErrorMsgs.Count & " τηλέφωνα. Παρακαλώ διορθώστε." + vbNewLine +
                   msgError + vbNewLine +
                   "Το μήνυμα δεν μπορεί να σταλεί.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Λάθη σε τηλέφωνα")
        End If

        Return RetVal
    End Function

    ''' <summary>
    ''' Posts an XML request for each batch of up to 499 numbers, authenticating with smsUserName
    ''' and the decrypted smsSecretKey. The reply's &lt;status&gt; decides each batch. A status of 0
    ''' moves on to the next batch. Any other value sets HasErrors, shows a box for the listed codes
    ''' or logs the code, and stops the remaining batches. The success box and ArchiveSMS run only
    ''' when the last batch succeeds, and a batch whose reply has no closing status tag is passed
    ''' over without a report.
    ''' </summary>
    Sub SendSMSCyta(ByVal MobilePhones As String(),
                    ByVal SmsMessage As String,
                   ByVal SelectedPhone As Integer,
                   Optional ByVal bAuto As Boolean = False,
                   Optional ByRef HasErrors As Boolean = False)
        ' A validation failure returns before the credentials are read and leaves HasErrors as the
        ' caller set it. The other send subs start the same way.
        If PhoneNumbersHasErrors(MobilePhones, SelectedPhone) Then Exit Sub
        ' Retrieve SMS Providers Credentials from the local MSS db
        Dim SQL As String = "SELECT smsProviderID, smsProviderName, smsUserName, smsPassword, smsSecretKey, smsProviderDefault, smsProviderEnabled" &
                            " FROM tblSMS" &
                            " WHERE smsProviderName='" & SMS_Providers(0) & "'"
        '-10 refer to connection Where MessagesII
        Dim dt_SMSProviders As DataTable
        dt_SMSProviders = RunSqlAccessR(SQL, -10, 0)

        ' Rows(0) throws if tblSMS has no row for this provider name.
        Dim AuthToken As String = dt_SMSProviders.Rows(0)("smsUserName")
        ' The stored secret is decrypted with Decrypt and a fixed key string. Only the decrypted
        ' form goes into the request, and it is masked with asterisks before the request text is
        ' archived.
        Dim smsSecretKey As String = Decrypt(dt_SMSProviders.Rows(0)("smsSecretKey"), "ENCRYPTION_KEY_PLACEHOLDER")
        'cyta param for send sms
        Dim BatchNumberSMS As Integer = 499
        ' The batch count rounds up to whole batches of 499. 10 phones give 1 batch, and 1000
        ' phones give 3 (499, 499 and 2).
        Dim BatchNumber As Integer = (MobilePhones.Count - 1) \ BatchNumberSMS + 1
        For i As Integer = 1 To BatchNumber

            Dim strRecipients As String = Nothing
            Dim UBoundRecipientsSent As Integer = 0
            'telephones for the batch
            For Each sTel In MobilePhones
                ' Each phone is placed by Array.IndexOf, the position of its first occurrence.
                ' With 1000 numbers, batch 2 takes positions 499 to 997. A number listed twice is
                ' added to the batch of its first occurrence each time it appears.
                If Array.IndexOf(MobilePhones, sTel) >= (i - 1) * BatchNumberSMS And Array.IndexOf(MobilePhones, sTel) < (i) * BatchNumberSMS Then
                    strRecipients += "<m>" & sTel & "</m>"
                    UBoundRecipientsSent += 1
                End If
            Next

            ' strRecipients stays Nothing only when no phone fell into this batch, and the sub
            ' then ends without a report.
            If IsNothing(strRecipients) Then
                Exit Sub
            End If


            Dim SmsMessageXml As String

            ' SecurityElement.Escape replaces <, >, &, quotes and apostrophes with XML entities,
            ' so the message text cannot break the request document.
            SmsMessageXml = System.Security.SecurityElement.Escape(SmsMessage)

            'create SMS request
            Dim strXML As String =
                "<?xml version=""1.0"" encoding=""UTF-8"" ?>" +
                " <websmsapi>" +
                " <version>1.0</version>" +
                " <username>" & AuthToken & "</username>" +
                " <secretkey>" & smsSecretKey & "</secretkey>" +
                " <recipients>" +
                " <count>" & UBoundRecipientsSent & "</count>" +
                " <mobiles>" & strRecipients &
                " </mobiles>" +
                " </recipients>" +
                " <message>" & SmsMessageXml & "</message>" +
                " <language>el</language>" +
                "</websmsapi>"
            ' The request is encoded as UTF-8 to match both the XML declaration and the
            ' Content-Type charset. <count> is built in the same loop as the <m> list, so the two
            ' agree.
            Dim byteArray As Byte() = Encoding.UTF8.GetBytes(strXML)
            'prepare post web request.
            Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(My.Settings.SmsCytaUrl)
            request.Method = "POST"
            request.ContentType = "application/xml; charset=utf-8"
            ' The Using block closes the request stream, which has to happen before GetResponse
            ' sends the request.
            Using stream As System.IO.Stream = request.GetRequestStream()
                stream.Write(byteArray, 0, byteArray.Length)
                stream.Flush()
            End Using
            'retrieve response.
            Dim strDocResult As String = String.Empty
            ' GetResponse throws a WebException on a network failure or an error HTTP status.
            ' Nothing in this sub catches it, so it leaves the sub.
            Dim response As System.Net.WebResponse = request.GetResponse()
            Using streamreader As New System.IO.StreamReader(response.GetResponseStream(), Encoding.UTF8)
                strDocResult = streamreader.ReadToEnd()

                Dim strResult As String = strDocResult
                Dim str As String
                Dim sta As Integer
                Dim endpos As Integer
                Dim strSearchFor As String = "<status>"

                'retrieve status
                str = Mid(strResult, strResult.IndexOf(strSearchFor) + Len(strSearchFor) + 1)
                sta = 1
                ' IndexOf is 0-based and Mid is 1-based, hence the +1. For "<status>0</status>"
                ' the tag is at 0, so Mid starts at 9 and gives "0</status>". "</status>" is at
                ' index 1 of that text, so endpos is 1 and Mid(str, 1, 1) is "0". endpos is
                ' therefore the length of the tag's content.
                endpos = Mid(strResult, strResult.IndexOf(strSearchFor) + Len(strSearchFor) + 1).IndexOf("</status>")

                If Not (endpos = -1) Then
                    ' The content is converted to Integer implicitly, which throws if the status
                    ' text is not numeric.
                    Dim Res As Integer = Mid(str, sta, endpos)

                    If Res = 0 Then
                        'retrieve lot
                        strSearchFor = "<lot>"
                        str = Mid(strResult, strResult.IndexOf(strSearchFor) + Len(strSearchFor) + 1)
                        sta = 1
                        endpos = Mid(strResult, strResult.IndexOf(strSearchFor) + Len(strSearchFor) + 1).IndexOf("</lot>")

                        If Not (endpos = -1) Then
                            Dim ReferenceId As String = Mid(str, sta, endpos)

                            ' Batches before the last one that return status 0 produce no box and
                            ' no archive. On the last batch, ArchiveSMS gets the full MobilePhones
                            ' array but only this batch's request text.
                            If i = BatchNumber Then
                                If Not bAuto Then _
                                        MsgBox("Το μήνυμα στάληκε με επιτυχία." & vbNewLine &
                                           "lot = " & ReferenceId, MsgBoxStyle.Information, "Επιτυχημένη Αποστολή")
                                ' The secret key is replaced by asterisks before the request text
                                ' is stored.
                                ArchiveSMS(MobilePhones, SmsMessage, SelectedPhone, Replace(strXML, smsSecretKey, "********"), "Cyta")
                            End If
                        Else
                            ' This handles a reply without a <lot>. It does the same as above, but
                            ' the box shows no reference number.
                            If i = BatchNumber Then
                                If Not bAuto Then _
                                MsgBox("Το μήνυμα στάληκε με επιτυχία.", MsgBoxStyle.Information, "Επιτυχημένη Αποστολή")
                                ArchiveSMS(MobilePhones, SmsMessage, SelectedPhone, Replace(strXML, smsSecretKey, "********"), "Cyta")
                            End If
                        End If
                    Else
                        ' HasErrors is ByRef, so SendSMSToTeacher sees the failure through its
                        ' SendErrors variable.
                        HasErrors = True
                        'no need to send msg on each batch sms.
                        If Not bAuto Then
                            ' A code not listed here still sets HasErrors and stops the batches,
                            ' but shows no box.
                            Select Case Res
                                Case 1
                                    MsgBox("Send SMS Errors: You are not allowed to use the service." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                                Case 2
                                    MsgBox("Send SMS Errors: The service is suspended." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                                Case 9
                                    MsgBox("Send SMS Errors: Generic send sms failure." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                                Case 10
                                    MsgBox("Authentication Errors: User not found or Suspended cybee account/Invalid Secret Key." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbInformation, "Αποτυχημένη Αποστολή")
                                Case 11
                                    MsgBox("Authentication Errors: Configuration settings not found for Username." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                                Case 12
                                    MsgBox("Authentication Errors: Web Sms Api Suspended or Terms not accepted." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                                Case 13
                                    MsgBox("Authentication Errors: Client IP does not match expected IP." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                                Case 19
                                    MsgBox("Authentication Errors: Registered mobile number for username not found." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                                Case 20
                                    MsgBox("Validation Errors: missing field values or case (lower/upper) of elements." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                                Case 21
                                    MsgBox("Validation Errors: invalid username." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                                Case 22
                                    MsgBox("Validation Errors: invalid characters in Recipients." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                                Case 23
                                    MsgBox("Validation Errors: invalid characters in recipient count." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                                Case 24
                                    MsgBox("Validation Errors: invalid language." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                                Case 25
                                    MsgBox("Validation Errors: cybee recipients count and user entered count does not match." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                                Case 26
                                    MsgBox("Validation Errors: Recipients list is bigger than allowed." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                                Case 27
                                    MsgBox("Validation Errors: Invalid mobile number found." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                                Case 28
                                    MsgBox("Validation Errors: Message length is bigger than allowed." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                                Case 29
                                    MsgBox("Validation Errors: Unsupported Content Type." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                                Case 30
                                    MsgBox("Validation Errors: Missing HTTP Post request body." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                                Case 31
                                    MsgBox("Validation Errors: Max allowed sms messages per day threshold reached." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                                Case 39
                                    MsgBox("Validation Errors: Invalid Version." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                                Case 90
                                    MsgBox("Exceptions: Exception." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                                Case 91
                                    MsgBox("Exceptions: Exception processing URL Encoded request." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                                Case 92
                                    MsgBox("Exceptions: Exception processing XML request." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                                Case 93
                                    MsgBox("Exceptions: Invalid XML request data." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                            End Select
                        Else
                            ' In bAuto mode only the numeric code is logged, timed with the
                            ' database server's GETDATE().
                            SQL = "INSERT INTO tblMessageAutoSMSErrorLog (errorDateTime, ErrorText, SMS_Provider) VALUES (" &
                                  "GETDATE(),'" & Res & "', 'Cyta'" &
                                  ")"
                            RunSqlAccessR(SQL, -10, 0)
                        End If

                        ' Exit For skips the remaining batches. Batches already accepted stay
                        ' sent, and nothing is archived, because archiving happens only on the
                        ' last batch.
                        Exit For
                    End If
                End If
            End Using
        Next


    End Sub
    ''' <summary>
    ''' Sends all numbers in one XML request, without batching. It authenticates with smsUserName
    ''' and the decrypted smsPassword and uses smsSender as the message header. Each number gets the
    ''' 357 prefix in its own Profile element. The reply is plain text: a leading "OK" means
    ''' success, and anything else is an error string matched exactly against the known codes.
    ''' </summary>
    Sub SendSMSmicrosms(ByVal MobilePhones As String(),
                   ByVal SmsMessage As String,
                   ByVal SelectedPhone As Integer,
                   Optional ByVal bAuto As Boolean = False,
                    Optional ByRef HasErrors As Boolean = False)
        If PhoneNumbersHasErrors(MobilePhones, SelectedPhone) Then Exit Sub
        ' Retrieve SMS Providers Credentials from the local MSS db
        Dim SQL As String = "SELECT smsProviderID, smsProviderName, smsUserName, smsPassword, smsSecretKey, smsProviderDefault, smsProviderEnabled, smsSender" &
                            " FROM tblSMS" &
                            " WHERE smsProviderName='" & SMS_Providers(1) & "'"
        '-10 refer to connection Where MessagesII
        Dim dt_SMSProviders As DataTable
        dt_SMSProviders = RunSqlAccessR(SQL, -10, 0)

        Dim Username As String = dt_SMSProviders.Rows(0)("smsUserName")
        Dim Password As String = Decrypt(dt_SMSProviders.Rows(0)("smsPassword"), "ENCRYPTION_KEY_PLACEHOLDER")
        Dim smsSender As String = dt_SMSProviders.Rows(0)("smsSender")

        ' strRecipients starts as Nothing, and += on Nothing treats it as an empty string, so the
        ' first number simply starts the list.
        Dim strRecipients As String = Nothing

        'telephones for the batch
        For Each sTel In MobilePhones
            ' 35699999999 = (+)35699999999 
            strRecipients += "<Profile num=""357" & sTel & """ fname="""" lname=""""/>"
        Next

        'create SMS request
        Dim sms_batch_id As String = GetRandomString(7)
        Dim sms_id As String = SmsMessage
        ' The batch id is seven random letters from GetRandomString. Header and body are wrapped
        ' in CDATA, so the message text is placed without entity escaping. The personalisation and
        ' name-size attributes are fixed, and each profile's fname and lname are empty.
        Dim strXML As String =
            "<?xml version=""1.0""?>" &
            "<MESSAGES>" &
            "<USER LOGIN=""" & Username & """ PASSWORD=""" & Password & """ />" &
            "<MSG BATCHID=""" & sms_batch_id & """ SENTTYPE="""" SENTDATE="""" SENTTIME="""" UNICODE=""0"" PERSONALIZE=""1"" FNAMESIZE=""13"" LNAMESIZE=""14"" PRIORITY=""0"">" &
            "<HEADER><![CDATA[" & smsSender & "]]></HEADER>" &
            "<BODY><![CDATA[" & SmsMessage & "]]></BODY>" & strRecipients &
            "</MSG></MESSAGES>"


        Dim byteArray As Byte() = Encoding.UTF8.GetBytes(strXML)
        'prepare post web request.
        Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(My.Settings.SmsMicroSmsUrl)
        request.Method = "POST"
        request.ContentType = "application/xml; charset=utf-8"
        Using stream As System.IO.Stream = request.GetRequestStream()
            stream.Write(byteArray, 0, byteArray.Length)
            stream.Flush()
        End Using
        'retrieve response.
        Dim strDocResult As String = String.Empty
        Dim response As System.Net.WebResponse = request.GetResponse()
        Using streamreader As New System.IO.StreamReader(response.GetResponseStream(), Encoding.UTF8)
            strDocResult = streamreader.ReadToEnd()

            'response
            'Reference Id like OK 15442811 is OK formated. 15442811 is the id
            If Left(strDocResult, 2) = "OK" Then
                ' Right with Length - 3 drops "OK" and the following space: "OK 15442811" has
                ' length 11, so the last 8 characters are the id.
                If Not bAuto Then _
            MsgBox("Το μήνυμα στάληκε με επιτυχία." & vbNewLine &
                   "Message ID = " & Right(strDocResult, strDocResult.Length - 3), MsgBoxStyle.Information, "Επιτυχημένη Αποστολή")
                ' The whole array is archived as one message, with the password masked in the
                ' stored XML.
                ArchiveSMS(MobilePhones, SmsMessage, SelectedPhone, Replace(strXML, Password, "********"), "MicroSMS")
            Else
                HasErrors = True
                If Not bAuto Then
                    ' Select Case compares the whole reply, so an error string with extra text or
                    ' whitespace falls to Case Else, which shows the raw reply.
                    Select Case strDocResult
                        Case "Error 1"
                            MsgBox("Configuration Error. Please contact the administrator." & vbNewLine &
                            "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 3"
                            MsgBox("Software Maintenance. Contact the administrator." & vbNewLine &
                   "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 5"
                            MsgBox("Server Maintenance. Contact the administrator." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 10"
                            MsgBox("Service not currently in use. Contact the administrator." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbInformation, "Αποτυχημένη Αποστολή")
                        Case "Error 12"
                            MsgBox("Login error." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 15"
                            MsgBox("Service Unavailable. Contact the administrator." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 20"
                            MsgBox("Internal Server Error. Contact the administrator." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 25"
                            MsgBox("Bad Request." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 32"
                            MsgBox("The username was disabled. Contact the administrator." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 37"
                            MsgBox("Account must be activated." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 43"
                            MsgBox("Username failed." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 47"
                            MsgBox("Incorrect Password." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 49"
                            MsgBox("Not available balance." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 50"
                            MsgBox("IP is Blocked. Contact the administrator." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 51"
                            MsgBox("User not authorized." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 137"
                            MsgBox("Title cannot be empty." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 138"
                            MsgBox("Message cannot be empty." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 142"
                            MsgBox("Message cannot be empty." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 162"
                            MsgBox("Mobile is empty." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 163"
                            MsgBox("Mobile is not numeric." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 165"
                            MsgBox("Error regarding mobile number." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 181"
                            MsgBox("Mobile is in blacklist." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 183"
                            MsgBox("Country not available." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case Else
                            MsgBox(strDocResult & vbNewLine &
                               "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                    End Select
                Else
                    ' The raw reply is logged with its quotes doubled, whether or not it matched a
                    ' listed code.
                    SQL = "INSERT INTO tblMessageAutoSMSErrorLog (errorDateTime, ErrorText, SMS_Provider) VALUES (" &
                          "GETDATE(),'" & Replace(strDocResult, "'", "''") & "', 'MicroSMS'" &
                          ")"
                    RunSqlAccessR(SQL, -10, 0)
                End If
            End If

        End Using


    End Sub

    ''' <summary>
    ''' Sends the message as a URL-encoded POST, one request per batch of up to 200 numbers, each
    ''' prefixed with 357 and joined with commas. The text is upper-cased and stripped of accents
    ''' before sending. The XML reply's &lt;action&gt; is "error" or "sendmessage". Errors set
    ''' HasErrors and are shown or logged, while each successful batch shows its status and archives
    ''' its own slice of numbers. A failed batch does not stop the later ones.
    ''' </summary>
    Sub SendSMSeasysmscy(ByVal MobilePhones As String(),
                   ByVal SmsMessage As String,
                   ByVal SelectedPhone As Integer,
                   Optional ByVal bAuto As Boolean = False,
                    Optional ByRef HasErrors As Boolean = False)
        'Takes : smsProviderName, smsUserName, smsPassword, smsSender
        If PhoneNumbersHasErrors(MobilePhones, SelectedPhone) Then Exit Sub

        Dim SQL As String = "SELECT smsProviderID, smsProviderName, smsUserName, smsPassword, smsSecretKey, smsProviderDefault, smsProviderEnabled, smsSender" &
                    " FROM tblSMS" &
                    " WHERE smsProviderName='" & SMS_Providers(2) & "'"
        '-10 refer to connection Where MessagesII
        Dim dt_SMSProviders As DataTable
        dt_SMSProviders = RunSqlAccessR(SQL, -10, 0)

        Dim Username As String = dt_SMSProviders.Rows(0)("smsUserName")
        Dim Password As String = Decrypt(dt_SMSProviders.Rows(0)("smsPassword"), "ENCRYPTION_KEY_PLACEHOLDER")
        Dim smsSender As String = dt_SMSProviders.Rows(0)("smsSender")

        Dim BatchNumberSMS As Integer = 200
        ' Integer division plus one: 150 numbers give 1 batch and 450 give 3. Exactly 200 give 2,
        ' and the second finds no numbers and ends the sub through the Nothing check below.
        Dim BatchNumber As Integer = MobilePhones.Count \ BatchNumberSMS + 1
        For i As Integer = 1 To BatchNumber

            Dim strRecipients As String = Nothing
            Dim UBoundRecipientsSent As Integer = 0
            ' 35699999999 = (+)35699999999
            'telephones for the batch
            For Each sTel In MobilePhones
                If Array.IndexOf(MobilePhones, sTel) >= (i - 1) * BatchNumberSMS And Array.IndexOf(MobilePhones, sTel) < (i) * BatchNumberSMS Then
                    strRecipients += "357" & sTel & ","
                    UBoundRecipientsSent += 1
                End If
            Next

            If IsNothing(strRecipients) Then
                Exit Sub
            End If

            ' Left drops the comma added after the last number.
            strRecipients = Left(strRecipients, strRecipients.Length - 1)

            Dim Text As String = SmsMessage
            Dim SecureText As String = ""
            ' Only lowercase Latin a to z is kept as typed. Every other character goes through
            ' StrConv uppercase, so Greek lowercase becomes capitals. RemoveDiacritics then strips
            ' the accents, so "Καλή μέρα ok" becomes "ΚΑΛΗ ΜΕΡΑ ok".
            For Each c In Text
                If Not Regex.IsMatch(c, "[a-z]") Then
                    c = StrConv(c, VbStrConv.Uppercase)
                End If
                SecureText += c
            Next
            Text = SecureText
            Text = RemoveDiacritics(Text)
            ' Of the query values, only the message text goes through EscapeDataString. The base
            ' address comes from the SmsEasySmsUrl setting.
            Dim myUri As New Uri(My.Settings.SmsEasySmsUrl & "?action=sendmessage" _
                                 & "&username=" & Username _
                                 & "&password=" & Password _
                                 & "&recipient=" & strRecipients _
                                & "&messagetype=SMS:TEXT" _
                                & "&messagedata=" & Uri.EscapeDataString(Text))

            ' The parameters travel in the URL, so the POST body is empty, and the Content-Type
            ' header is set regardless.
            Dim byteArray As Byte() = Encoding.UTF8.GetBytes("")
            'prepare post web request.
            Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(myUri.AbsoluteUri)
            request.Method = "POST"
            request.ContentType = "application/xml; charset=utf-8"
            Using stream As System.IO.Stream = request.GetRequestStream()
                stream.Write(byteArray, 0, byteArray.Length)
                stream.Flush()
            End Using
            'retrieve response.
            Dim strDocResult As String = String.Empty
            Dim response As System.Net.WebResponse = request.GetResponse()
            Using streamreader As New System.IO.StreamReader(response.GetResponseStream(), Encoding.UTF8)
                strDocResult = streamreader.ReadToEnd()

                'response
                Dim strResult As String
                Dim str As String
                Dim sta As Integer
                Dim endpos As Integer
                Dim strSearchFor As String
                Dim ActionResult As String = ""
                strResult = strDocResult
                strSearchFor = "<action>"
                str = Mid(strResult, strResult.IndexOf(strSearchFor) + Len(strSearchFor) + 1)
                sta = 1
                ' This uses the same tag extraction as SendSMSCyta. When the closing tag is not
                ' found, ActionResult stays empty and the batch is neither reported nor archived.
                endpos = Mid(strResult, strResult.IndexOf(strSearchFor) + Len(strSearchFor) + 1).IndexOf("</action>")

                If Not (endpos = -1) Then ActionResult = Mid(str, sta, endpos)

                If ActionResult = "error" Then
                    Dim ErrorCode As String = ""
                    Dim ErrorMessage As String = ""
                    strResult = strDocResult
                    strSearchFor = "<errorcode>"
                    str = Mid(strResult, strResult.IndexOf(strSearchFor) + Len(strSearchFor) + 1)
                    sta = 1
                    endpos = Mid(strResult, strResult.IndexOf(strSearchFor) + Len(strSearchFor) + 1).IndexOf("</errorcode>")
                    If Not (endpos = -1) Then ErrorCode = Mid(str, sta, endpos)
                    strResult = strDocResult
                    strSearchFor = "<errormessage>"
                    str = Mid(strResult, strResult.IndexOf(strSearchFor) + Len(strSearchFor) + 1)
                    sta = 1
                    endpos = Mid(strResult, strResult.IndexOf(strSearchFor) + Len(strSearchFor) + 1).IndexOf("</errormessage>")
                    If Not (endpos = -1) Then ErrorMessage = Mid(str, sta, endpos)

                    HasErrors = True
                    'no need to send msg on each batch sms.
                    If Not bAuto Then
                        MsgBox("Error Code: " + ErrorCode + vbNewLine +
                                    "Error Message: " + ErrorMessage + vbNewLine +
                                    "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                    Else
                        SQL = "INSERT INTO tblMessageAutoSMSErrorLog (errorDateTime, ErrorText, SMS_Provider) VALUES (" &
                              "GETDATE(),'" & Replace(ErrorCode, "'", "''") & "', 'easySMS'" &
                              ")"
                        RunSqlAccessR(SQL, -10, 0)
                    End If

                ElseIf ActionResult = "sendmessage" Then
                    Dim StatusMessage As String = ""
                    Dim MessageId As String = ""

                    strResult = strDocResult
                    strSearchFor = "<statusmessage>"
                    str = Mid(strResult, strResult.IndexOf(strSearchFor) + Len(strSearchFor) + 1)
                    sta = 1
                    endpos = Mid(strResult, strResult.IndexOf(strSearchFor) + Len(strSearchFor) + 1).IndexOf("</statusmessage>")
                    If Not (endpos = -1) Then StatusMessage = Mid(str, sta, endpos)

                    ' The <messageid> search runs on the text after <statusmessage>, not the whole
                    ' reply, so it finds a messageid that follows the status message.
                    strResult = str
                    strSearchFor = "<messageid>"
                    str = Mid(strResult, strResult.IndexOf(strSearchFor) + Len(strSearchFor) + 1)
                    sta = 1
                    endpos = Mid(strResult, strResult.IndexOf(strSearchFor) + Len(strSearchFor) + 1).IndexOf("</messageid>")
                    If Not (endpos = -1) Then MessageId = Mid(str, sta, endpos)

                    ' Setting HasErrors to False here makes the flag reflect the most recent batch
                    ' that returned an action. A later success therefore clears an earlier batch's
                    ' error.
                    HasErrors = False
                    'no need to send msg on each batch sms.
                    If Not bAuto Then
                        MsgBox("statusmessage =" + StatusMessage + vbNewLine +
                               "messageid =" + MessageId, MsgBoxStyle.Information, "Αποστολή μηνύματος")
                    End If
                    ' Skip and Take archive this batch's positional slice: batch 2 of 450 numbers
                    ' archives positions 200 to 399.
                    ArchiveSMS(MobilePhones.Skip((i - 1) * BatchNumberSMS).Take(BatchNumberSMS).ToArray(), SmsMessage, SelectedPhone, Replace(myUri.ToString, Password, "********"), "easySMS")
                End If

            End Using
        Next

    End Sub

    ''' <summary>
    ''' Reads the same tblSMS row as SendSMSeasysmscy but sends through two GET calls per batch with
    ''' WebClient. The first call sends and returns an smsid, and the second asks for that id's
    ''' status. Replies are parsed by stripping quotes and braces and splitting on commas and
    ''' colons, not by a JSON parser. Batching, the 357 prefix and the text conversion match
    ''' SendSMSeasysmscy.
    ''' </summary>
    Sub SendSMSeasysmscy_new(ByVal MobilePhones As String(),
                   ByVal SmsMessage As String,
                   ByVal SelectedPhone As Integer,
                   Optional ByVal bAuto As Boolean = False,
                    Optional ByRef HasErrors As Boolean = False)
        'Takes : smsProviderName, smsUserName, smsPassword, smsSecretKey
        If PhoneNumbersHasErrors(MobilePhones, SelectedPhone) Then Exit Sub

        Dim SQL As String = "SELECT smsProviderID, smsProviderName, smsUserName, smsPassword, smsSecretKey, smsProviderDefault, smsProviderEnabled, smsSender" &
                    " FROM tblSMS" &
                    " WHERE smsProviderName='" & SMS_Providers(2) & "'"
        '-10 refer to connection Where MessagesII
        Dim dt_SMSProviders As DataTable
        dt_SMSProviders = RunSqlAccessR(SQL, -10, 0)

        Dim Username As String = dt_SMSProviders.Rows(0)("smsUserName")
        Dim Password As String = Decrypt(dt_SMSProviders.Rows(0)("smsPassword"), "ENCRYPTION_KEY_PLACEHOLDER")
        Dim smsSender As String = dt_SMSProviders.Rows(0)("smsSender")

        Dim BatchNumberSMS As Integer = 200
        Dim BatchNumber As Integer = MobilePhones.Count \ BatchNumberSMS + 1
        For i As Integer = 1 To BatchNumber

            Dim strRecipients As String = Nothing
            Dim UBoundRecipientsSent As Integer = 0
            ' 35699999999 = (+)35699999999
            'telephones for the batch
            For Each sTel In MobilePhones
                If Array.IndexOf(MobilePhones, sTel) >= (i - 1) * BatchNumberSMS And Array.IndexOf(MobilePhones, sTel) < (i) * BatchNumberSMS Then
                    strRecipients += "357" & sTel & ","
                    UBoundRecipientsSent += 1
                End If
            Next

            If IsNothing(strRecipients) Then
                Exit Sub
            End If

            strRecipients = Left(strRecipients, strRecipients.Length - 1)

            Dim Text As String = SmsMessage
            Dim SecureText As String = ""
            For Each c In Text
                If Not Regex.IsMatch(c, "[a-z]") Then
                    c = StrConv(c, VbStrConv.Uppercase)
                End If
                SecureText += c
            Next
            Text = SecureText
            Text = RemoveDiacritics(Text)
            Dim Sender As String = ""

            ' Username, password and text go through EscapeDataString. The numbers are joined with
            ' commas as they are, and the originator value is fixed in the query string.
            Dim url As String = "https://panel.adex.ws:9503/api?action=sendsms&originator=SchoolSMS&username=" & Uri.EscapeDataString(Username) & "&password=" & Uri.EscapeDataString(Password) & "&tell=" & strRecipients & "&text=" & Uri.EscapeDataString(Text)
            Dim myWebClient As New System.Net.WebClient()
            ' OpenRead issues a GET, and a network or HTTP error throws out of the sub.
            Dim myStream As System.IO.Stream = myWebClient.OpenRead(url)
            Dim sr As New System.IO.StreamReader(myStream)
            Dim subkey As String = sr.ReadToEnd()
            sr.Close()
            ' A reply {"smsid":"123","error":null} becomes smsid:123,error:null, which splits into
            ' the pairs smsid/123 and error/null. A value containing a comma or colon would be
            ' split further.
            subkey = Replace(subkey, """", "").Replace("{", "").Replace("}", "")
            Dim np As String() = Split(subkey, ",")
            For Each st In np
                Dim sp As String() = Split(st, ":")
                Select Case sp(0)
                    Case "smsid"
                        Sender = sp(1)
                    Case "error"
                        If sp(1) <> "null" Then
                            HasErrors = True
                            If Not bAuto Then
                                MsgBox(sp(1) + vbNewLine +
                                       "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                            End If
                        End If
                End Select
            Next
            Dim MessageId As String = ""
            ' Sender starts as an empty string, so a reply with no smsid key still leads to a
            ' status request with an empty smsid. Only a literal null skips it.
            If Sender <> "null" Then

                url = "https://panel.adex.ws:9503/api?action=getstatus&username=" & Uri.EscapeDataString(Username) & "&password=" & Uri.EscapeDataString(Password) & "&smsid=" & Sender
                myStream = myWebClient.OpenRead(url)
                sr = New System.IO.StreamReader(myStream)
                subkey = sr.ReadToEnd()
                sr.Close()
                subkey = Replace(subkey, """", "").Replace("{", "").Replace("}", "")
                np = Split(subkey, ",")
                For Each st In np
                    Dim sp As String() = Split(st, ":")
                    Select Case sp(0)
                        Case "status"
                            ' Any status value counts as success: HasErrors is reset, the status
                            ' is shown, and this batch's slice is archived. The password is masked
                            ' in its escaped form, since that is how it appears in the URL.
                            MessageId = sp(1)
                            HasErrors = False
                            'no need to send msg on each batch sms.
                            If Not bAuto Then
                                MsgBox("statusmessage =" + MessageId + vbNewLine +
                                       "messageid =" + Sender, MsgBoxStyle.Information, "Αποστολή μηνύματος")
                            End If
                            ArchiveSMS(MobilePhones.Skip((i - 1) * BatchNumberSMS).Take(BatchNumberSMS).ToArray(), SmsMessage, SelectedPhone, Replace(url, Uri.EscapeDataString(Password), "********"), "easySMS_NEW")
                        Case "error"
                    End Select
                Next
            End If
            ' The client is disposed once per batch, and both StreamReaders were closed right
            ' after their reads.
            myWebClient.Dispose()


        Next


    End Sub
    ''' <summary>
    ''' Handles the request and reply like SendSMSmicrosms, posting to the SmsSendMeSmsUrl setting,
    ''' with two differences. Numbers are sent without the 357 prefix. An error string missing from
    ''' the list sets HasErrors but shows no box, because there is no Case Else.
    ''' </summary>
    Sub SendSMSsendmesms(ByVal MobilePhones As String(),
                   ByVal SmsMessage As String,
                   ByVal SelectedPhone As Integer,
                   Optional ByVal bAuto As Boolean = False,
                    Optional ByRef HasErrors As Boolean = False)
        If PhoneNumbersHasErrors(MobilePhones, SelectedPhone) Then Exit Sub
        ' Retrieve SMS Providers Credentials from the local MSS db
        Dim SQL As String = "SELECT smsProviderID, smsProviderName, smsUserName, smsPassword, smsSecretKey, smsProviderDefault, smsProviderEnabled, smsSender" &
                            " FROM tblSMS" &
                            " WHERE smsProviderName='" & SMS_Providers(5) & "'"
        '-10 refer to connection Where MessagesII
        Dim dt_SMSProviders As DataTable
        dt_SMSProviders = RunSqlAccessR(SQL, -10, 0)

        Dim Username As String = dt_SMSProviders.Rows(0)("smsUserName")
        Dim Password As String = Decrypt(dt_SMSProviders.Rows(0)("smsPassword"), "ENCRYPTION_KEY_PLACEHOLDER")
        Dim smsSender As String = dt_SMSProviders.Rows(0)("smsSender")

        Dim strRecipients As String = Nothing

        'telephones for the batch
        For Each sTel In MobilePhones
            ' Numbers go out exactly as validated: eight digits with no country prefix.
            strRecipients += "<Profile num=""" & sTel & """ fname="""" lname=""""/>"
        Next

        'create SMS request
        Dim sms_batch_id As String = GetRandomString(7)
        Dim sms_id As String = SmsMessage
        Dim strXML As String =
            "<?xml version=""1.0""?>" &
            "<MESSAGES>" &
            "<USER LOGIN=""" & Username & """ PASSWORD=""" & Password & """ />" &
            "<MSG BATCHID=""" & sms_batch_id & """ SENTTYPE="""" SENTDATE="""" SENTTIME="""" UNICODE=""0"" PERSONALIZE=""1"" FNAMESIZE=""13"" LNAMESIZE=""14"" PRIORITY=""0"">" &
            "<HEADER><![CDATA[" & smsSender & "]]></HEADER>" &
            "<BODY><![CDATA[" & SmsMessage & "]]></BODY>" & strRecipients &
            "</MSG></MESSAGES>"


        Dim byteArray As Byte() = Encoding.UTF8.GetBytes(strXML)
        'prepare post web request.
        Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(My.Settings.SmsSendMeSmsUrl)
        request.Method = "POST"
        request.ContentType = "application/xml; charset=utf-8"
        Using stream As System.IO.Stream = request.GetRequestStream()
            stream.Write(byteArray, 0, byteArray.Length)
            stream.Flush()
        End Using
        'retrieve response.
        Dim strDocResult As String = String.Empty
        Dim response As System.Net.WebResponse = request.GetResponse()
        Using streamreader As New System.IO.StreamReader(response.GetResponseStream(), Encoding.UTF8)
            strDocResult = streamreader.ReadToEnd()

            'response
            'Reference Id like OK 15442811 is OK formated. 15442811 is the id
            If Left(strDocResult, 2) = "OK" Then
                If Not bAuto Then _
            MsgBox("Το μήνυμα στάληκε με επιτυχία." & vbNewLine &
                   "Message ID = " & Right(strDocResult, strDocResult.Length - 3), MsgBoxStyle.Information, "Επιτυχημένη Αποστολή")
                ArchiveSMS(MobilePhones, SmsMessage, SelectedPhone, Replace(strXML, Password, "********"), "SendMeSMS")
            Else
                HasErrors = True
                If Not bAuto Then
                    Select Case strDocResult
                        Case "Error 1"
                            MsgBox("Configuration Error. Please contact the administrator." & vbNewLine &
                            "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 3"
                            MsgBox("Software Maintenance. Contact the administrator." & vbNewLine &
                   "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 5"
                            MsgBox("Server Maintenance. Contact the administrator." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 10"
                            MsgBox("Service not currently in use. Contact the administrator." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbInformation, "Αποτυχημένη Αποστολή")
                        Case "Error 12"
                            MsgBox("Login error." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 15"
                            MsgBox("Service Unavailable. Contact the administrator." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 20"
                            MsgBox("Internal Server Error. Contact the administrator." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 25"
                            MsgBox("Bad Request." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 32"
                            MsgBox("The username was disabled. Contact the administrator." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 37"
                            MsgBox("Account must be activated." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 43"
                            MsgBox("Username failed." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 47"
                            MsgBox("Incorrect Password." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 49"
                            MsgBox("Not available balance." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 50"
                            MsgBox("IP is Blocked. Contact the administrator." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 51"
                            MsgBox("User not authorized." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 137"
                            MsgBox("Title cannot be empty." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 138"
                            MsgBox("Message cannot be empty." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 142"
                            MsgBox("Message cannot be empty." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 162"
                            MsgBox("Mobile is empty." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 163"
                            MsgBox("Mobile is not numeric." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 165"
                            MsgBox("Error regarding mobile number." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 181"
                            MsgBox("Mobile is in blacklist." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Case "Error 183"
                            MsgBox("Country not available." & vbNewLine &
                "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                    End Select
                Else
                    ' In bAuto mode every error reply, listed or not, is logged with its quotes
                    ' doubled.
                    SQL = "INSERT INTO tblMessageAutoSMSErrorLog (errorDateTime, ErrorText, SMS_Provider) VALUES (" &
                          "GETDATE(),'" & Replace(strDocResult, "'", "''") & "', 'SendMeSMS'" &
                          ")"
                    RunSqlAccessR(SQL, -10, 0)
                End If
            End If

        End Using

    End Sub

    ''' <summary>
    ''' Rewrites text character by character through a lookup table. Uppercase Greek letters shaped
    ''' like Latin ones become those Latin letters, the other uppercase Greek letters become the %
    ''' codes listed, a space becomes +, and %, &amp; and # are percent-escaped. Characters not in
    ''' the table, including lowercase Greek, pass through unchanged, so "ΑΓ Β" gives "A%13+B".
    ''' </summary>
    Private Function Character_map(msg As String) As String
        Dim chars As Hashtable
        Dim buffer As String
        Dim c As String
        'encoding special greek caracters to hexa
        'using char :  %
        chars = New Hashtable
        chars.Add("Α", "A")
        chars.Add("Β", "B")
        chars.Add("Γ", "%13")
        chars.Add("Δ", "%10")
        chars.Add("Ε", "E")
        chars.Add("Ζ", "Z")
        chars.Add("Η", "H")
        chars.Add("Θ", "%19")
        chars.Add("Ι", "I")
        chars.Add("Κ", "K")
        chars.Add("Λ", "%14")
        chars.Add("Μ", "M")
        chars.Add("Ν", "N")
        chars.Add("Ξ", "%1A")
        chars.Add("Ο", "O")
        chars.Add("Π", "%16")
        chars.Add("Ρ", "P")
        chars.Add("Σ", "%18")
        chars.Add("Τ", "T")
        chars.Add("Υ", "Y")
        chars.Add("Φ", "%12")
        chars.Add("Χ", "X")
        chars.Add("Ψ", "%17")
        chars.Add("Ω", "%15")
        chars.Add(" ", "+")
        chars.Add("%", "%25")
        chars.Add("&", "%26")
        chars.Add("#", "%23")

        buffer = ""
        Dim ca As Char() = msg.ToCharArray()
        For i As Integer = 0 To ca.Length - 1
            c = ca(i)
            ' c is a one-character String, which matches the String keys the table was built with.
            ' A Char key would not be equal to them.
            If chars.ContainsKey(c) Then
                buffer += chars(c)
            Else
                buffer += ca(i)
            End If
        Next
        Return buffer
    End Function
    ''' <summary>
    ''' Encodes text as a string of two-digit hex values by position in two lookup strings. A
    ''' character's index in GSM_CharsTable is appended as two hex digits. An index in
    ''' GSM_E_CharsTable is appended after the prefix 1B, which is 27 formatted with X2. A character
    ''' found in neither table is dropped, and one present in both gets both codes.
    ''' </summary>
    Private Function GSMChar(ByVal PlainText As String)
        Dim GSM_CharsTable As String = ""
        GSM_CharsTable = GSM_CharsTable & "@£$¥èéùìòÇ`Øø`Åå" '16
        GSM_CharsTable = GSM_CharsTable & "Δ_ΦΓΛΩΠΨΣΘΞ`ÆæßÉ" '16
        GSM_CharsTable = GSM_CharsTable & " !\""#¤%&'()*=,-./" '16
        GSM_CharsTable = GSM_CharsTable & "0123456789:;<=>?" '16
        GSM_CharsTable = GSM_CharsTable & "¡ABCDEFGHIJKLMNO" '16
        GSM_CharsTable = GSM_CharsTable & "PQRSTUVWXYZÄÖÑÜ`" '16
        GSM_CharsTable = GSM_CharsTable & "¿abcdefghijklmno" '16
        GSM_CharsTable = GSM_CharsTable & "pqrstuvwxyzäöñüà" '16

        Dim GSM_E_CharsTable As String = ""
        GSM_E_CharsTable = GSM_E_CharsTable & "````````````````" '16
        GSM_E_CharsTable = GSM_E_CharsTable & "````^```````````" '16
        GSM_E_CharsTable = GSM_E_CharsTable & "````````{}`````\\" '16
        GSM_E_CharsTable = GSM_E_CharsTable & "````````````[~]`" '16
        GSM_E_CharsTable = GSM_E_CharsTable & "|```````````````" '16
        GSM_E_CharsTable = GSM_E_CharsTable & "````````````````" '16
        GSM_E_CharsTable = GSM_E_CharsTable & "`````€``````````" '16
        GSM_E_CharsTable = GSM_E_CharsTable & "````````````````" '16

        Dim strGSMChar As String = ""
        For Each objChar As Char In PlainText.ToCharArray()
            ' IndexOf returns the first position, so a character that occurs more than once in a
            ' table, such as the backtick, always encodes as its first position.
            Dim objIndex As Integer = GSM_CharsTable.IndexOf(objChar)
            If (objIndex <> -1) Then strGSMChar = strGSMChar & objIndex.ToString("X2")
            Dim objIndex_E As Integer = GSM_E_CharsTable.IndexOf(objChar)
            If (objIndex_E <> -1) Then
                strGSMChar = strGSMChar & (27).ToString("X2")
                strGSMChar = strGSMChar & objIndex_E.ToString("X2")
            End If
        Next

        Return strGSMChar
    End Function
    ''' <summary>
    ''' Posts the same XML layout as SendSMSCyta, but with a &lt;header&gt; from smsSender and a
    ''' plain &lt;password&gt; instead of a secret key, in batches of up to 499 numbers. The whole
    ''' reply body is a numeric code. 0 archives this batch's slice, and any other value sets
    ''' HasErrors, which stops the loop after the current batch. Only code 93 is logged in bAuto
    ''' mode, and the other codes pass silently then.
    ''' </summary>
    Sub SendSMSgtDigital(ByVal MobilePhones As String(),
                   ByVal SmsMessage As String,
                   ByVal SelectedPhone As Integer,
                   Optional ByVal bAuto As Boolean = False,
                         Optional ByRef HasErrors As Boolean = False)
        If PhoneNumbersHasErrors(MobilePhones, SelectedPhone) Then Exit Sub
        ' Retrieve SMS Providers Credentials from the local MSS db
        Dim SQL As String = "SELECT smsProviderID, smsProviderName, smsUserName, smsPassword, smsSecretKey, smsProviderDefault, smsProviderEnabled, smsSender" &
                            " FROM tblSMS" &
                            " WHERE smsProviderName='" & SMS_Providers(3) & "'"
        '-10 refer to connection Where MessagesII
        Dim dt_SMSProviders As DataTable
        dt_SMSProviders = RunSqlAccessR(SQL, -10, 0)

        Dim Username As String = dt_SMSProviders.Rows(0)("smsUserName")
        Dim Password As String = Decrypt(dt_SMSProviders.Rows(0)("smsPassword"), "ENCRYPTION_KEY_PLACEHOLDER")
        Dim smsSender As String = dt_SMSProviders.Rows(0)("smsSender")

        Dim BatchNumberSMS As Integer = 499
        ' Integer division plus one: 499 numbers give 2 batches, and the empty second batch ends
        ' the sub through the Nothing check.
        Dim BatchNumber As Integer = MobilePhones.Count \ BatchNumberSMS + 1
        For i As Integer = 1 To BatchNumber

            Dim strRecipients As String = Nothing
            Dim UBoundRecipientsSent As Integer = 0
            'telephones for the batch
            For Each sTel In MobilePhones
                If Array.IndexOf(MobilePhones, sTel) >= (i - 1) * BatchNumberSMS And Array.IndexOf(MobilePhones, sTel) < (i) * BatchNumberSMS Then
                    strRecipients += "<m>" & sTel & "</m>"
                    UBoundRecipientsSent += 1
                End If
            Next

            If IsNothing(strRecipients) Then
                Exit Sub
            End If


            Dim SmsMessageXml As String

            SmsMessageXml = System.Security.SecurityElement.Escape(SmsMessage)

            'create SMS request
            Dim strXML As String =
                "<?xml version=""1.0"" encoding=""UTF-8"" ?>" +
                " <websmsapi>" +
                " <version>1.0</version>" +
                " <header>" & smsSender & "</header>" +
                " <username>" & Username & "</username>" +
                " <password>" & Password & "</password>" +
                " <recipients>" +
                " <count>" & UBoundRecipientsSent & "</count>" +
                " <mobiles>" & strRecipients &
                " </mobiles>" +
                " </recipients>" +
                " <message>" & SmsMessageXml & "</message>" +
                " <language>el</language>" +
                "</websmsapi>"
            Dim byteArray As Byte() = Encoding.UTF8.GetBytes(strXML)
            'prepare post web request.
            Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(My.Settings.SmsGtDigitalUrl)
            request.Method = "POST"
            request.ContentType = "application/xml; charset=utf-8"
            Using stream As System.IO.Stream = request.GetRequestStream()
                stream.Write(byteArray, 0, byteArray.Length)
                stream.Flush()
            End Using
            'retrieve response.
            Dim strDocResult As String = String.Empty
            Dim response As System.Net.WebResponse = request.GetResponse()
            Using streamreader As New System.IO.StreamReader(response.GetResponseStream(), Encoding.UTF8)
                strDocResult = streamreader.ReadToEnd()
                'response
                Dim Res As Integer = CInt(strDocResult)
                ' CInt converts the entire reply, so a reply that is not a number throws an
                ' InvalidCastException out of the sub.
                Select Case Res
                    Case 0
                        If Not bAuto Then _
                        MsgBox("Το μήνυμα στάληκε με επιτυχία.", MsgBoxStyle.Information, "Επιτυχημένη Αποστολή")
                        ArchiveSMS(MobilePhones.Skip((i - 1) * BatchNumberSMS).Take(BatchNumberSMS).ToArray(), SmsMessage, SelectedPhone, Replace(strXML, Password, "********"), "gtDigital")
                    Case 1
                        HasErrors = True
                        If Not bAuto Then _
                        MsgBox("Send SMS Errors: You are not allowed to use the service." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                    Case 2
                        HasErrors = True
                        If Not bAuto Then _
                        MsgBox("Send SMS Errors: The service is suspended." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                    Case 9
                        HasErrors = True
                        If Not bAuto Then _
                        MsgBox("Send SMS Errors: Generic send sms failure." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                    Case 10
                        HasErrors = True
                        If Not bAuto Then _
                        MsgBox("Authentication Errors: User not found or Suspended account." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbInformation, "Αποτυχημένη Αποστολή")
                    Case 11
                        HasErrors = True
                        If Not bAuto Then _
                        MsgBox("Authentication Errors: Configuration settings not found for Username." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                    Case 12
                        HasErrors = True
                        If Not bAuto Then _
                        MsgBox("Authentication Errors: Web Sms Api Suspended or Terms not accepted." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                    Case 13
                        HasErrors = True
                        If Not bAuto Then _
                        MsgBox("Authentication Errors: Client IP does not match expected IP." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                    Case 19
                        HasErrors = True
                        If Not bAuto Then _
                        MsgBox("Authentication Errors: Registered mobile number for username not found." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                    Case 20
                        HasErrors = True
                        If Not bAuto Then _
                        MsgBox("Validation Errors: missing field values or case (lower/upper) of elements." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                    Case 21
                        HasErrors = True
                        If Not bAuto Then _
                        MsgBox("Validation Errors: invalid username." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                    Case 22
                        HasErrors = True
                        If Not bAuto Then _
                        MsgBox("Validation Errors: invalid characters in Recipients." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                    Case 23
                        HasErrors = True
                        If Not bAuto Then _
                        MsgBox("Validation Errors: invalid characters in recipient count." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                    Case 24
                        HasErrors = True
                        If Not bAuto Then _
                        MsgBox("Validation Errors: invalid language." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                    Case 25
                        HasErrors = True
                        If Not bAuto Then _
                        MsgBox("Validation Errors: recipients count and user entered count does not match." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                    Case 26
                        HasErrors = True
                        If Not bAuto Then _
                        MsgBox("Validation Errors: Recipients list is bigger than allowed." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                    Case 27
                        HasErrors = True
                        If Not bAuto Then _
                        MsgBox("Validation Errors: Invalid mobile number found." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                    Case 28
                        HasErrors = True
                        If Not bAuto Then _
                        MsgBox("Validation Errors: Message length is bigger than allowed." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                    Case 29
                        HasErrors = True
                        If Not bAuto Then _
                        MsgBox("Validation Errors: Unsupported Content Type." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                    Case 30
                        HasErrors = True
                        If Not bAuto Then _
                        MsgBox("Validation Errors: Missing HTTP Post request body." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                    Case 31
                        HasErrors = True
                        If Not bAuto Then _
                        MsgBox("Validation Errors: Max allowed sms messages per day threshold reached." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                    Case 39
                        HasErrors = True
                        If Not bAuto Then _
                        MsgBox("Validation Errors: Invalid Version." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                    Case 90
                        HasErrors = True
                        If Not bAuto Then _
                        MsgBox("Exceptions: Exception." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                    Case 91
                        HasErrors = True
                        If Not bAuto Then _
                        MsgBox("Exceptions: Exception processing URL Encoded request." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                    Case 92
                        HasErrors = True
                        If Not bAuto Then _
                        MsgBox("Exceptions: Exception processing XML request." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                    Case 93
                        HasErrors = True
                        If Not bAuto Then
                            MsgBox("Exceptions: Invalid XML request data." & vbNewLine &
                                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                        Else
                            SQL = "INSERT INTO tblMessageAutoSMSErrorLog (errorDateTime, ErrorText, SMS_Provider) VALUES (" &
                                  "GETDATE(),'" & Res & "', 'gtDigital'" &
                                  ")"
                            RunSqlAccessR(SQL, -10, 0)
                        End If
                    ' A code not listed still sets HasErrors, so the loop stops without a box.
                    Case Else
                        HasErrors = True

                End Select

            End Using
            ' HasErrors is ByRef, so a True value passed in by the caller would also stop the loop
            ' after the first batch. SendSMSToTeacher always passes False.
            If HasErrors Then Exit For

        Next


    End Sub
    ''' <summary>
    ''' Sends through the WebsmsService web-service proxy instead of a hand-built request. For each
    ''' batch of up to 499 numbers it authenticates, calls sendSM with GSM data coding, then calls
    ''' getBatchStatus on the returned id. A batch counts as sent when getBatchStatus returns
    ''' Nothing. Otherwise the collected status strings are shown or logged. An authentication error
    ''' stops all further batches.
    ''' </summary>
    Sub SendSMSWebSMS(ByVal MobilePhones As String(),
                   ByVal SmsMessage As String,
                   ByVal SelectedPhone As Integer,
                   Optional ByVal bAuto As Boolean = False,
                          Optional ByRef HasErrors As Boolean = False)
        If PhoneNumbersHasErrors(MobilePhones, SelectedPhone) Then Exit Sub
        ' Retrieve SMS Providers Credentials from the local MSS db
        Dim SQL As String = "SELECT smsProviderID, smsProviderName, smsUserName, smsPassword, smsSecretKey, smsProviderDefault, smsProviderEnabled, smsSender" &
                            " FROM tblSMS" &
                            " WHERE smsProviderName='" & SMS_Providers(4) & "'"
        '-10 refer to connection Where MessagesII
        Dim dt_SMSProviders As DataTable
        dt_SMSProviders = RunSqlAccessR(SQL, -10, 0)

        Dim Username As String = dt_SMSProviders.Rows(0)("smsUserName")
        Dim Password As String = Decrypt(dt_SMSProviders.Rows(0)("smsPassword"), "ENCRYPTION_KEY_PLACEHOLDER")
        Dim smsSender As String = dt_SMSProviders.Rows(0)("smsSender")

        Dim BatchNumberSMS As Integer = 499
        Dim BatchNumber As Integer = MobilePhones.Count \ BatchNumberSMS + 1
        For i As Integer = 1 To BatchNumber

            Dim strRecipients As String = Nothing
            Dim UBoundRecipientsSent As Integer = 0
            'telephones for the batch
            For Each sTel In MobilePhones
                If Array.IndexOf(MobilePhones, sTel) >= (i - 1) * BatchNumberSMS And Array.IndexOf(MobilePhones, sTel) < (i) * BatchNumberSMS Then
                    strRecipients += sTel + ";"
                    UBoundRecipientsSent += 1
                End If
            Next

            If IsNothing(strRecipients) Then
                Exit Sub
            End If
            ' The semicolon-joined list loses its last semicolon and is split back into an array
            ' for sendSM.
            strRecipients = Left(strRecipients, strRecipients.Length - 1)

            Dim AuthUsername As String = Username
            Dim AuthPassword As String = Password
            Dim strSecretKey As String = ""
            Dim strError As String = ""

            ' A new proxy is created and authenticated for every batch.
            Dim objWebSMS As New cy.com.websms.www.WebsmsService()
            'Authentication.
            objWebSMS.Authenticate(AuthUsername, AuthPassword, strSecretKey, strError)
            ' strSecretKey and strError start empty and are read after Authenticate. The key is
            ' passed on to sendSM and getBatchStatus, and a non-empty strError is treated as a
            ' login failure.
            If strError <> "" Then
                HasErrors = True
                If Not bAuto Then _
                    MsgBox("Σφάλμα: " & strError & vbNewLine &
                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                Exit For
            End If

            Dim aStrRecipient() As String = Split(strRecipients, ";")

            Dim strStatus1, strStatus2 As String

            strStatus1 = ""
            strStatus2 = ""

            Dim objStatus(100) As cy.com.websms.www.messageStatus
            Dim sendSMStrSmsId As String
            Dim sngTmp As Single

            ' sendSM fills strStatus2 and strStatus1, which are copied to strPassID and strDescr
            ' straight after, because both variables are reused as outputs of getBatchStatus.
            sendSMStrSmsId = objWebSMS.sendSM(strSecretKey, smsSender, SmsMessage, cy.com.websms.www.dataCoding.GSM, aStrRecipient, strStatus2, strStatus1, sngTmp, objStatus)

            Dim strPassID As String = strStatus2
            Dim strDescr As String = strStatus1
            Dim objStat As cy.com.websms.www.messageDeliveryStatus() = Nothing
            Dim lngTmp1, lngTmp2, lngTmp3 As System.DateTime
            Dim blnTmp1, blnTmp2, blnTmp3, blnTmp4 As Boolean
            Dim intTmp As Integer
            strStatus1 = objWebSMS.getBatchStatus(strSecretKey, sendSMStrSmsId, lngTmp1, blnTmp1, lngTmp2, blnTmp2, lngTmp3, blnTmp3, intTmp, blnTmp4, strStatus2, strError, objStat)
            Dim intI As Integer = 0
            ' strAll gathers the batch status, the two sendSM strings and the getBatchStatus
            ' result for the error text. Newlines are turned into spaces before it is logged.
            Dim strAll As String = strStatus2 + vbNewLine + strPassID + vbNewLine + strStatus1 + vbNewLine + strDescr
            If IsNothing(strStatus1) Then
                If Not bAuto Then _
                    MsgBox("Το μήνυμα στάληκε με επιτυχία.", vbInformation, "Επιτυχημένη Αποστολή")
                ' The archive stores the sendSM id in place of a request text.
                ArchiveSMS(aStrRecipient, SmsMessage, SelectedPhone, sendSMStrSmsId, "WebSMS")
            Else
                HasErrors = True
                'no need to send msg on each batch sms.
                If Not bAuto Then
                    MsgBox("Σφάλμα: " & strAll & vbNewLine &
                           "Το μήνυμα δεν έχει σταλεί.", vbCritical, "Αποτυχημένη Αποστολή")
                Else
                    SQL = "INSERT INTO tblMessageAutoSMSErrorLog (errorDateTime, ErrorText, SMS_Provider) VALUES (" &
                          "GETDATE(),'" & Replace(strAll.Replace(vbNewLine, " "), "'", "''") & "', 'WebSMS'" &
                          ")"
                    RunSqlAccessR(SQL, -10, 0)
                End If
            End If


        Next

    End Sub
    ''' <summary>
    ''' Records a sent message: one tblMessage row, then one tblMessageRecepient row per number,
    ''' naming the number's owners and their relation to it. Recipient rows are inserted as
    ''' multi-row VALUES statements of up to 1000 rows each. The sender column takes TeacherName,
    ''' and UrlOrPostSent stores whatever request text or id the caller passed, already masked by
    ''' the caller.
    ''' </summary>
    Private Sub ArchiveSMS(ByVal MobilePhones As String(),
                   ByVal SmsMessage As String,
                   ByVal SelectedPhone As Integer,
                   ByVal UrlOrPostSent As String,
                SMS_Provider As String)
        Dim Msgstring As String
        Dim MessageID As Integer = 0

        ' Apostrophes in the message become spaces rather than doubled quotes, so the stored text
        ' differs from the sent text wherever it had an apostrophe.
        SmsMessage = Replace(SmsMessage, "'", " ")
        ' The three date columns take the server date from GetDateTimeFromSQLServer, called once
        ' per column and formatted yyyy/MM/dd. DateTimeCreatedExact uses GETDATE() for the full
        ' time.
        Msgstring =
            "INSERT INTO tblMessage (MessageText, msgType, msgGroup, msgImportance, DateTimeCreated, " &
            "DateTimeToDeliver, DateTimeToExpire, MessageSentSuccesffuly, IsSMS, msgSender, DateTimeCreatedExact, UrlOrPostSent, SMS_Provider) " &
            "VALUES ('" & SmsMessage & "', " &
            0 & ", '" &
            "', " & 0 & ", '" & GetDateTimeFromSQLServer().ToString("yyyy/MM/dd") & "', '" &
            GetDateTimeFromSQLServer().ToString("yyyy/MM/dd") & "', '" &
            GetDateTimeFromSQLServer().ToString("yyyy/MM/dd") & "', " & 1 & ", " & 1 & ", '" & Replace(TeacherName, "'", "''") & "', GETDATE(), '" & Replace(UrlOrPostSent, "'", "''") & "', '" & SMS_Provider & "')"
        ' MessageID starts at 0 and goes to RunSqlAccessR in the slot where the other calls pass
        ' -10. Each recipient row below uses whatever value it holds after this call.
        RunSqlAccessR(Msgstring, MessageID, 0)

        'Next, we insert the recipients of the message into the MessageRecepient table
        Dim MsgRecepientCounter As Integer = 0

        Msgstring =
            "INSERT INTO tblMessageRecepient (MessageID, Recepient, RecepientPhone, RecepientRelation, msgViewed, msgResponse) " &
            "VALUES "

        For Each MobilePhone In MobilePhones
            Dim strMobilePhone As String
            ' Owners come from GetTelephoneOwnersFaster with the caller's SelectedPhone and are
            ' joined with commas. When no owner is found, the fallback label is stored instead.
            Dim PossibleUsers As List(Of String) = GetTelephoneOwnersFaster(MobilePhone, SelectedPhone)
            strMobilePhone = Join(PossibleUsers.ToArray(), ",")
            'limit to 100 length of field
            strMobilePhone = Left(strMobilePhone, 100)

            If strMobilePhone = "" Then
                strMobilePhone = "Άγνωστο"
            End If

            Dim RecepientRelation As New List(Of String)

            If IsNothing(tblStudentTelephones_) Then CopyTableStudentTelephones_()

            ' A student record is selected when the number appears in any of its three phone
            ' columns, regardless of which column was used for sending.
            Dim Telephones = From Phone In tblStudentTelephones_
                       Where Phone.Item("StudentPhone").ToString() = MobilePhone Or
                             Phone.Item("FatherPhone").ToString() = MobilePhone Or
                             Phone.Item("MotherPhone").ToString() = MobilePhone
                       Select [StudentPhone] = Phone.Item("StudentPhone").ToString(),
                              [FatherPhone] = Phone.Item("FatherPhone").ToString(),
                              [MotherPhone] = Phone.Item("MotherPhone").ToString(),
                              [TeacherPhone] = "",
                              [PreferredPhone] = Phone.Item("PreferredPhone")

            Dim dt_Telephones As New DataTable()
            dt_Telephones.Columns.Add("StudentPhone", Type.GetType("System.String"))
            dt_Telephones.Columns.Add("FatherPhone", Type.GetType("System.String"))
            dt_Telephones.Columns.Add("MotherPhone", Type.GetType("System.String"))
            dt_Telephones.Columns.Add("TeacherPhone", Type.GetType("System.String"))
            dt_Telephones.Columns.Add("PreferredPhone", Type.GetType("System.String"))

            For Each usr In Telephones
                Dim row As DataRow = dt_Telephones.NewRow()
                row("StudentPhone") = usr.StudentPhone
                row("FatherPhone") = usr.FatherPhone
                row("MotherPhone") = usr.MotherPhone
                row("TeacherPhone") = usr.TeacherPhone
                row("PreferredPhone") = usr.PreferredPhone
                dt_Telephones.Rows.Add(row)
            Next

            ' tblUsers_ rows with this TeMobile are added with empty student columns, so they can
            ' only receive the teacher label.
            Dim Users = From User In tblUsers_
                          Where Not IsDBNull(User.Item("TeMobile")) AndAlso
                               User.Item("TeMobile") = MobilePhone
                          Select [AM] = User.Item("userPMP"),
                          [StudentPhone] = "",
                          [FatherPhone] = "",
                          [MotherPhone] = "",
                          [TeacherPhone] = User.Item("TeMobile"),
                          [PreferredPhone] = 4

            For Each usr In Users
                Dim row As DataRow = dt_Telephones.NewRow()
                row("StudentPhone") = usr.StudentPhone
                row("FatherPhone") = usr.FatherPhone
                row("MotherPhone") = usr.MotherPhone
                row("TeacherPhone") = usr.TeacherPhone
                row("PreferredPhone") = usr.PreferredPhone
                dt_Telephones.Rows.Add(row)
            Next

            ' Each matching row gives one label, tested in the order student, father, mother,
            ' teacher. A row whose student and father numbers are both this number is labelled as
            ' student only. A number found on three student records gives three comma-joined
            ' labels.
            For Each rw As DataRow In dt_Telephones.Rows
                'prepare recipient string for sql insert
                If MobilePhone = rw("StudentPhone") Then
                    RecepientRelation.Add("Μαθητής")
                ElseIf MobilePhone = rw("FatherPhone") Then
                    RecepientRelation.Add("Πατέρας")
                ElseIf MobilePhone = rw("MotherPhone") Then
                    RecepientRelation.Add("Μητέρα")
                ElseIf MobilePhone = rw("TeacherPhone") Then
                    RecepientRelation.Add("Καθηγητής")
                Else
                    RecepientRelation.Add("Άγνωστο")

                End If
            Next


            'save to sql location database

            Dim strRecepient As String = Join(RecepientRelation.ToArray(), ",")
            ' strRecepient holds only fixed labels and is inserted without quote doubling.
            ' msgViewed is 1 and msgResponse is empty for every row. Each row ends with ", " so
            ' the last two characters can be cut before the statement runs.
            Msgstring = Msgstring & "(" & MessageID & ", " &
                        "'" & Replace(strMobilePhone.ToString(), "'", "''") & "', " &
                        "'" & Replace(MobilePhone, "'", "''") & "', " &
                        "'" & strRecepient & "', " &
                        1 & ", " &
                        "'" & "'), "

            MsgRecepientCounter += 1

            ' After 1000 rows the statement is closed, run, and restarted. With 2500 numbers it
            ' runs at 1000 and 2000, and the final 500 run after the loop. With exactly 1000 the
            ' counter is 0 after the loop, so the final run is skipped.
            If MsgRecepientCounter = 1000 Then
                Msgstring = Left(Msgstring, Msgstring.Length - 2)
                Msgstring = Msgstring & ";"
                RunSqlAccessR(Msgstring, -10, 0)
                Msgstring =
                    "INSERT INTO tblMessageRecepient (MessageID, Recepient, RecepientPhone, RecepientRelation, msgViewed, msgResponse) " &
                    "VALUES "
                MsgRecepientCounter = 0
            End If
        Next

        Msgstring = Left(Msgstring, Msgstring.Length - 2)
        Msgstring = Msgstring & ";"
        If MsgRecepientCounter > 0 Then _
            RunSqlAccessR(Msgstring, -10, 0)
        End Sub
    ''' <summary>
    ''' Cached-table counterpart of GetTelephoneOwners, used by ArchiveSMS. Student rows come from
    ''' tblStudentTelephones_, teacher rows from tblUsers_ tagged with PreferredPhone 4, and teacher
    ''' names from Teachers_. Only student names still need a query on Students. SelectedPhone 5 is
    ''' also accepted and matches the father's or mother's number.
    ''' </summary>
    Private Function GetTelephoneOwnersFaster(MobilePhone As String, SelectedPhone As Integer) As List(Of String)
        Dim RetVal As New List(Of String)

        If IsNothing(tblStudentTelephones_) Then CopyTableStudentTelephones_()

        If MobilePhone <> "" Then
            'search within table
            Dim Telephones = (From Phone In tblStudentTelephones_
                   Where Phone.Item("StudentPhone").ToString() = MobilePhone Or
                         Phone.Item("FatherPhone").ToString() = MobilePhone Or
                         Phone.Item("MotherPhone").ToString() = MobilePhone
                   Select [AM] = Phone.Item("AM"),
                   [StudentPhone] = Phone.Item("StudentPhone").ToString(),
                   [FatherPhone] = Phone.Item("FatherPhone").ToString(),
                   [MotherPhone] = Phone.Item("MotherPhone").ToString(),
                   [TeacherPhone] = "",
                   [PreferredPhone] = Phone.Item("PreferredPhone"))

            Dim dt_Telephones As New DataTable()
            dt_Telephones.Columns.Add("AM", Type.GetType("System.String"))
            dt_Telephones.Columns.Add("StudentPhone", Type.GetType("System.String"))
            dt_Telephones.Columns.Add("FatherPhone", Type.GetType("System.String"))
            dt_Telephones.Columns.Add("MotherPhone", Type.GetType("System.String"))
            dt_Telephones.Columns.Add("TeacherPhone", Type.GetType("System.String"))
            ' The column order AM, StudentPhone, FatherPhone, MotherPhone, TeacherPhone,
            ' PreferredPhone matches the UNION in GetTelephoneOwners. rw(rw("PreferredPhone"))
            ' therefore reads the preferred column by position, with 4 reading TeacherPhone.
            dt_Telephones.Columns.Add("PreferredPhone", Type.GetType("System.Int32"))

            For Each Phone In Telephones
                Dim row As DataRow = dt_Telephones.NewRow()
                row("AM") = Phone.AM
                row("StudentPhone") = Phone.StudentPhone
                row("FatherPhone") = Phone.FatherPhone
                row("MotherPhone") = Phone.MotherPhone
                row("TeacherPhone") = Phone.TeacherPhone
                row("PreferredPhone") = Phone.PreferredPhone
                dt_Telephones.Rows.Add(row)
            Next

            Dim Users = From User In tblUsers_
                        Where Not IsDBNull(User.Item("TeMobile")) AndAlso
                             User.Item("TeMobile") = MobilePhone
                        Select [AM] = User.Item("userPMP"),
                        [StudentPhone] = "",
                        [FatherPhone] = "",
                        [MotherPhone] = "",
                        [TeacherPhone] = User.Item("TeMobile"),
                        [PreferredPhone] = 4
            For Each usr In Users
                Dim row As DataRow = dt_Telephones.NewRow()
                row("AM") = usr.AM
                row("StudentPhone") = usr.StudentPhone
                row("FatherPhone") = usr.FatherPhone
                row("MotherPhone") = usr.MotherPhone
                row("TeacherPhone") = usr.TeacherPhone
                row("PreferredPhone") = usr.PreferredPhone
                dt_Telephones.Rows.Add(row)
            Next


            Dim SQL As String
            ' Accepting either parent column for 5 matches the comma-joined father and mother
            ' string that GetTelephone builds for that value.
            For Each rw As DataRow In dt_Telephones.Rows
                'prepare recipient string for sql insert
                If (SelectedPhone = 2 And MobilePhone = rw("FatherPhone")) Or
                   (SelectedPhone = 3 And MobilePhone = rw("MotherPhone")) Or
                   (SelectedPhone = 1 And MobilePhone = rw("StudentPhone")) Or
                   (SelectedPhone = 0 And MobilePhone = rw(rw("PreferredPhone"))) Or
                   (SelectedPhone = 5 And
                        (MobilePhone = rw("FatherPhone") Or MobilePhone = rw("MotherPhone"))
                   ) Then
                    ' Only numeric AM values are queried, since AM goes into the SQL unquoted.
                    ' Teacher rows matched through SelectedPhone 0 carry userPMP here and are
                    ' queried only when it is numeric.
                    If IsNumeric(rw("AM")) Then
                        SQL = "SELECT AM, LastName, FirstName, Class" &
                              " FROM Students" &
                              " WHERE AM = " & rw("AM")
                        Dim dt As DataTable
                        dt = RunSqlAccessR(SQL, -10, 0)
                        If dt.Rows.Count > 0 Then
                            'only if record is student
                            RetVal.Add(dt.Rows(0)("Class") & " " & dt.Rows(0)("AM") & " " & dt.Rows(0)("LastName") & " " & dt.Rows(0)("FirstName"))
                        End If
                    End If

                End If

                ' Rows tagged 4 are named from the cached Teachers_ whatever SelectedPhone is, and
                ' only the first matching FullName is added.
                If rw("PreferredPhone") = 4 Then
                    'teacher record
                    Dim Teacher = From Teachers In Teachers_
                                  Where Teachers.Item("PMP") = rw("AM")
                                  Select Teachers.Item("FullName")

                    Dim dt_Teachers As New DataTable()
                    dt_Teachers.Columns.Add("FullName", Type.GetType("System.String"))

                    For Each usr In Teacher
                        Dim row As DataRow = dt_Teachers.NewRow()
                        row("FullName") = usr
                        dt_Teachers.Rows.Add(row)
                    Next

                    If dt_Teachers.Rows.Count > 0 Then
                        RetVal.Add(dt_Teachers.Rows(0)("FullName"))
                    End If

                End If
            Next
        End If

        Return RetVal
    End Function
    ''' <summary>
    ''' Strips accents by decomposing to Unicode Form D, where an accented letter becomes its base
    ''' letter plus combining marks, then dropping every NonSpacingMark: "ά" becomes "α". The result
    ''' is left in decomposed form and not recomposed.
    ''' </summary>
    Private Function RemoveDiacritics(ByVal s As String)
        Dim i As Integer
        Dim sb As New System.Text.StringBuilder
        Dim c As Char
        Dim s_INTERMEDIARY As String

        s_INTERMEDIARY = s.Normalize(System.Text.NormalizationForm.FormD)
        For i = 0 To s_INTERMEDIARY.Length - 1
            c = s_INTERMEDIARY.Chars(i)
            If System.Globalization.CharUnicodeInfo.GetUnicodeCategory(c) _
                <> System.Globalization.UnicodeCategory.NonSpacingMark Then _
                sb.Append(c)
        Next i

        RemoveDiacritics = sb.ToString()
    End Function
    ''' <summary>
    ''' Builds a string of letters only, taken from the Base64 text of fresh GUIDs until length is
    ''' reached. Base64 of 16 bytes is 24 characters ending in "==". Digits, +, / and = are skipped,
    ''' so one GUID usually covers a short length and the loop draws another when it does not. A
    ''' length of 0 returns an empty string at once, and a negative length makes the StringBuilder
    ''' constructor throw.
    ''' </summary>
    Function GetRandomString(ByVal length As Integer) As String
        Dim sb As New StringBuilder(length)
        While sb.Length < length
            Dim g As Guid = Guid.NewGuid()
            Dim s As String = Convert.ToBase64String(g.ToByteArray())
            For Each c In s
                If Char.IsLetter(c) Then
                    sb.Append(c)
                    If sb.Length = length Then Exit For
                End If
            Next
        End While
        Return sb.ToString()
    End Function

End Module
