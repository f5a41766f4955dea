' Sends an SMS through whichever of six providers is chosen in cbSMSPROVIDER, and reads back each
' provider's balance. The send handler takes the checked contacts, the message text and the cost
' and balance labels on the form, blocks the send when the cost is higher than the balance (for
' the providers that check), then calls that provider's send routine and refreshes its balance.
' Three refreshers start a BackgroundWorker and two fetch the balance on the UI thread. Each
' credits function looks up the provider's row in tblSMS by name, decrypts the password, makes an
' HTTP or web-service call and cuts the value out of the reply text. It returns the Greek "cannot
' be retrieved" text when the row is missing or the value isn't found.
Partial Public Class frmSMS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' All figures compared here are read from form labels, so the balance check is only as current
    ''' as the last refresh. A branch that finds the cost too high resets the cursor and exits;
    ''' otherwise it sends and then refreshes that provider's balance.
    ''' </summary>
    Private Sub CmdSend_Click(sender As Object, e As EventArgs) Handles cmdSend.Click
        Cursor = Cursors.WaitCursor
        ' Uses the same two calls that Rb_CheckedChanged uses to count lblSingleRecepients: the
        ' checked tvContacts nodes, reduced to their telephone numbers.
        Dim phoneNumbers = GetCheckedChildNodesTelephones(GetCheckedChildNodes(tvContacts.Nodes))
        Dim sender_id = GetSelectedPhone()
        Dim smsText As String = txtSMS.Text
        ' The branch is chosen by comparing this text with SMS_Providers entries 0 to 5 in order.
        ' Text matching none of them falls to the final Else.
        Dim selectedSMSProvider = cbSMSPROVIDER.Text

        If selectedSMSProvider = SMS_Providers(0) Then
            ' Val reads only a period as the decimal point and stops at the first character it
            ' can't parse, so commas are replaced first: '1,25' becomes '1.25' and gives 1.25. Val
            ' of empty text gives 0.
            Dim cost As Double = Val(Replace(lblCost.Text, ",", "."))

            'Check the CytaBalance
            Dim CytaBalance As Double = 0.0
            Dim newCytaBalance As String
            newCytaBalance = Replace(lblCytaRemainingBalance.Text, ",", ".")
            ' The label is first tried as a plain number. If that fails, the next branch assumes
            ' one leading character before the number.
            If IsNumeric(newCytaBalance) Then
                CytaBalance = Val(newCytaBalance)
            Else
                ' Drops the first character before parsing, e.g. 'X12,50' becomes '12.50' and
                ' gives 12.5. An empty label makes Length - 1 negative, and Strings.Right throws
                ' on a negative length.
                CytaBalance = Val(Replace(Strings.Right(lblCytaRemainingBalance.Text, lblCytaRemainingBalance.Text.Length - 1), ",", "."))
            End If
            ' While the label still reads 'Υπολογίζεται', the comparison is skipped and the
            ' message is sent without a balance check.
            If lblCytaRemainingBalance.Text <> "Υπολογίζεται" AndAlso cost > CytaBalance Then
                MsgBox("Δεν υπάρχει αρκετό υπόλοιπο για την αποστολή αυτού του μηνύματος.", MsgBoxStyle.Critical, "Ανεπαρκές Υπόλοιπο")
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            SendSMSCyta(phoneNumbers, smsText, sender_id, False, False)
            ' Reloads the balance through LoadCytaRemainingBalance, the same call that runs when
            ' this provider is picked in the combo.
            LoadCytaRemainingBalance()
        ElseIf selectedSMSProvider = SMS_Providers(1) Then
            'Check the credits
            Dim cost As Double = Val(Replace(lblCost.Text, ",", "."))
            ' An empty or non-numeric credits label gives 0 from Val, so any positive cost stops
            ' the send.
            Dim MicroSatCredits As Double = Val(Replace(lblMicroSatCredits.Text, ",", "."))
            If cost > MicroSatCredits Then
                MsgBox("Δεν υπάρχει αρκετό υπόλοιπο για την αποστολή αυτού του μηνύματος.", MsgBoxStyle.Critical, "Ανεπαρκές Υπόλοιπο")
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            SendSMSmicrosms(phoneNumbers, smsText, sender_id, False, False)
            ' Only starts a background worker, so the credits label updates after this handler has
            ' returned.
            RefreshMicrosatCredits()
        ElseIf selectedSMSProvider = SMS_Providers(2) Then
            'Check the credits
            Dim cost As Double = Val(Replace(lblCost.Text, ",", "."))
            Dim eaysmsCredits As Double = Val(Replace(lbleasysmsbalance.Text, ",", "."))
            ' And and AndAlso share one precedence level and group left to right, so this reads
            ' (IsNumeric AndAlso cost > credits) And not the rate-limit text. A non-numeric label,
            ' such as error text, skips the check and lets the send go ahead.
            If IsNumeric(lbleasysmsbalance.Text) AndAlso cost > eaysmsCredits And lbleasysmsbalance.Text <> "You have sent too many requests. Please try again later." Then
                MsgBox("Δεν υπάρχει αρκετό υπόλοιπο για την αποστολή αυτού του μηνύματος.", MsgBoxStyle.Critical, "Ανεπαρκές Υπόλοιπο")
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            SendSMSeasysmscy(phoneNumbers, smsText, sender_id, False, False)
            RefresheasysmscyCredits()
        ElseIf selectedSMSProvider = SMS_Providers(3) Then
            ' This branch and the next one send with no balance check. Their refresh calls run
            ' synchronously and hold the form until the provider answers.
            SendSMSgtDigital(phoneNumbers, smsText, sender_id, False, False)
            RefreshgtDigitalCredits()
        ElseIf selectedSMSProvider = SMS_Providers(4) Then
            SendSMSWebSMS(phoneNumbers, smsText, sender_id, False, False)
            RefreshWebSMSCredits()
        ElseIf selectedSMSProvider = SMS_Providers(5) Then
            'Check the credits
            Dim cost As Double = Val(Replace(lblCost.Text, ",", "."))
            ' Same check as the second provider. A label still showing the Greek fallback text
            ' gives 0 from Val and so blocks any positive cost.
            Dim sendmesmsCredits As Double = Val(Replace(lblsendmesmsCredits.Text, ",", "."))
            If cost > sendmesmsCredits Then
                MsgBox("Δεν υπάρχει αρκετό υπόλοιπο για την αποστολή αυτού του μηνύματος.", MsgBoxStyle.Critical, "Ανεπαρκές Υπόλοιπο")
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            SendSMSsendmesms(phoneNumbers, smsText, sender_id, False, False)
            RefreshsendmesmsCredits()
        Else
            ' Reached when the combo text matches none of the six provider names, including when
            ' nothing is selected. Nothing is sent.
            MsgBox("Δεν έχετε επιλέξει παροχέα" & vbNewLine & "Η αποστολή μηνύματος δεν μπορεί να συνεχίσει", MsgBoxStyle.Information, "Αδύνατη αποστολή")
        End If
        ' The early exits reset the cursor themselves, so this line covers only the paths that
        ' reach the end.
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Shows the progress bar and starts the worker. Unlike the synchronous refreshers below, this
    ''' method does not hide the bar itself.
    ''' </summary>
    Private Sub RefreshMicrosatCredits()
        ProgressBar2.Visible = True
        ' RunWorkerAsync throws if the worker is already running. The IsBusy test means a second
        ' request made during a run is dropped, not queued.
        If Not bwRefreshMicrosatCredits.IsBusy Then bwRefreshMicrosatCredits.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Same pattern as RefreshMicrosatCredits, with its own worker and ProgressBar3.
    ''' </summary>
    Private Sub RefresheasysmscyCredits()
        ProgressBar3.Visible = True
        If Not bwRefresheasysmscyCBalance.IsBusy Then bwRefresheasysmscyCBalance.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Fetches the balance on the calling thread, so the UI waits for the whole HTTP round trip.
    ''' The bar is shown and hidden within this one call.
    ''' </summary>
    Private Sub RefreshgtDigitalCredits()
        ProgressBar4.Visible = True
        ' Whatever GetCreditsFromgtdigital returns, whether a balance or the fallback text, goes
        ' to UpdatelblgtdigitalCredits. An exception from the request leaves before the bar is
        ' hidden.
        UpdatelblgtdigitalCredits(GetCreditsFromgtdigital())
        ProgressBar4.Visible = False
        ' Resets the cursor even when a caller, such as the provider combo handler, set the wait
        ' cursor and still has steps to run.
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same synchronous pattern as RefreshgtDigitalCredits, using the web-service lookup in
    ''' GetCreditsFromWebSMS.
    ''' </summary>
    Private Sub RefreshWebSMSCredits()
        ProgressBar5.Visible = True
        UpdatelblWebSMSCredits(GetCreditsFromWebSMS())
        ProgressBar5.Visible = False
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Worker-based, like the second provider's refresh, with ProgressBar6.
    ''' </summary>
    Private Sub RefreshsendmesmsCredits()
        ProgressBar6.Visible = True
        If Not bwRefreshsendmesmsCredits.IsBusy Then bwRefreshsendmesmsCredits.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Declared without As, so it returns an Object holding a String: either the text between
    ''' &lt;credits&gt; and &lt;/credits&gt; in the reply, or the Greek fallback. It needs a tblSMS
    ''' row whose smsProviderName equals SMS_Providers(1), and only the first such row is used.
    ''' </summary>
    Private Function GetCreditsFromMicroSMS()
        'Αν δεν είναι με τη μέθοδο getapilogsinter.asp μόνο manual
        'Αλλιώς μπορεί να μας πει μόνο τελευταίο μήνυμα, μήνυμα ID, μυνήματα Batch, ημερομηνια
        'Αρα Δεν είμαστε σίγουροι για το υπόλοιπο ΕΚΤΟΣ ΑΝ ΤΟ ΤΡΕΞΕΙ ΚΑΠΟΙΟΣ ΑΛΛΟΣ ΚΑΝΕΙ ΑΠΟΣΤΟΛΗ ΜΕ ΑΛΛΟ ΚΛΕΙΔΙ

        Dim sqlx = "SELECT smsProviderID, smsProviderName, smsUserName, smsPassword, smsSecretKey, smsProviderDefault, smsProviderEnabled FROM " &
         "tblSMS WHERE smsProviderName='" & Replace(SMS_Providers(1), "'", "''") & "'"
        Dim dt As DataTable
        ' The provider name is embedded with each single quote doubled, so it stays one SQL string
        ' literal.
        dt = RunSqlAccessR(sqlx, -10, 0)
        Dim somethingWentWrongMessage As String
        somethingWentWrongMessage = "Δεν μπορεί να ανακτηθεί"
        ' With no matching row, the fallback text is kept and no network call is made.
        If dt.Rows.Count > 0 Then
            Dim xuser As String = dt.Rows(0).Item("smsUserName")
            ' The decrypted password goes into the query string. Uri.EscapeDataString stops
            ' characters such as & or = in the credentials from splitting the parameters.
            Dim xpass As String = Decrypt(dt.Rows(0).Item("smsPassword"), "ENCRYPTION_KEY_PLACEHOLDER")

            ' The POST body is zero bytes; every parameter travels in the URL.
            Dim postData As Byte() = System.Text.Encoding.UTF8.GetBytes("")

            ' The two-argument If returns its first operand unless that operand is Nothing. A
            ' string concatenation never is, so the empty-string alternative is never taken.
            Dim postURL = If("https://api.microsms.net/getapilogsinter.asp?usr=" + Uri.EscapeDataString(xuser) + "&psw=" + Uri.EscapeDataString(xpass), "")
            Dim objRequest As System.Net.WebRequest = System.Net.WebRequest.Create(postURL)
            objRequest.Method = "POST"
            objRequest.ContentType = "application/xml; charset=utf-8"

            'Post the data
            Using requestStream As System.IO.Stream = objRequest.GetRequestStream()
                requestStream.Write(postData, 0, postData.Length)
                requestStream.Flush()
            End Using

            'Get Response
            Dim scPostResponse As String = String.Empty
            ' GetResponse throws a WebException on network failure or a non-success HTTP status.
            ' Nothing here catches it, so it reaches the caller.
            Dim response As System.Net.WebResponse = objRequest.GetResponse()

            Using sr As New System.IO.StreamReader(response.GetResponseStream(), System.Text.Encoding.UTF8)
                scPostResponse = sr.ReadToEnd()
                Dim stringtoparse = scPostResponse
                Dim myString As String
                Dim startindex As Integer
                Dim endindex As Integer
                Dim sp As String = "<credits>"
                ' Example reply '<r><credits>42</credits></r>': IndexOf finds '<credits>' at
                ' 0-based 3. Adding its length 9 plus 1 gives 1-based 13, so myString is
                ' '42</credits></r>'.
                myString = Mid(stringtoparse, stringtoparse.IndexOf(sp) + Len(sp) + 1)
                startindex = 1
                ' The same Mid expression again. In the example, the closing tag is at 0-based 2
                ' in that tail, which is also the length of the value.
                endindex = Mid(stringtoparse, stringtoparse.IndexOf(sp) + Len(sp) + 1).IndexOf("</credits>")
                ' Mid(myString, 1, 2) yields '42'. If no closing tag follows, the fallback text
                ' stays.
                If Not endindex = -1 Then somethingWentWrongMessage = Mid(myString, startindex, endindex)
            End Using
        End If
        Return somethingWentWrongMessage
    End Function

    ''' <summary>
    ''' Asks the third provider for credit with a GET through WebClient. The reply is flat
    ''' JSON-style text, which is parsed by string splitting.
    ''' </summary>
    Private Function GetCreditsFromeasysmscySMS_new()
        Dim sqlx = "SELECT smsProviderID, smsProviderName, smsUserName, smsPassword, smsSecretKey, smsProviderDefault, smsProviderEnabled FROM " &
         "tblSMS WHERE smsProviderName='" & Replace(SMS_Providers(2), "'", "''") & "'"
        Dim dt As DataTable
        dt = RunSqlAccessR(sqlx, -10, 0)
        Dim somethingWentWrongMessage As String
        somethingWentWrongMessage = "Δεν μπορεί να ανακτηθεί"
        If dt.Rows.Count > 0 Then
            Dim xuser As String = dt.Rows(0).Item("smsUserName")
            Dim xpass As String = Decrypt(dt.Rows(0).Item("smsPassword"), "ENCRYPTION_KEY_PLACEHOLDER")

            'Query https://panel.adex.ws/api?action=getcredit&
            Dim account As String = ""
            Dim response As String
            Dim QueryURL As String = "https://panel.adex.ws:9503/api?action=getcredit&username=" & Uri.EscapeDataString(xuser) & "&password=" & Uri.EscapeDataString(xpass)

            ' OpenRead throws a WebException on failure. The nested Using blocks close the stream
            ' and reader before parsing begins.
            Using wcGetData As New Net.WebClient
                Using strmsg As IO.Stream = wcGetData.OpenRead(QueryURL)
                    Using srmsg As New IO.StreamReader(strmsg)
                        response = srmsg.ReadToEnd()
                    End Using
                End Using
            End Using
            ' Removing quotes and braces flattens the reply: {"Credit":"12.5","error":null}
            ' becomes Credit:12.5,error:null.
            response = Replace(response, Chr(34), "")
            response = response.Replace("{", "")
            response = response.Replace("}", "")
            Dim Parts() As String
            ' Splitting on commas, then on colons, relies on no value containing either character.
            ' A value with a colon keeps only the text before it.
            Parts = Split(response, ",")

            For Each Part In Parts
                Dim keyValue() As String = Split(Part, ":")
                ' keyValue(1) is read only for the 'Credit' and 'error' keys. Matching is
                ' case-sensitive, so any other spelling falls to Case Else.
                Select Case keyValue(0)
                    Case "Credit"
                        ' The literal text null counts as no value and leaves the result
                        ' unchanged. In the example, the result becomes '12.5'.
                        If Not keyValue(1) = "null" Then
                            somethingWentWrongMessage = keyValue(1)
                        End If
                    Case "error"
                        If Not keyValue(1) = "null" Then
                            ' Appends to whatever the result holds at that point. With Credit null
                            ' it gives 'Δεν μπορεί να ανακτηθεί (message)'; with Credit set and
                            ' listed first it gives '12.5 (message)'.
                            somethingWentWrongMessage += " (" + keyValue(1) + ")"
                        End If
                    Case Else
                End Select
            Next
        End If
        Return somethingWentWrongMessage
    End Function

    ''' <summary>
    ''' Balance lookup for the same provider over an XML reply. It reads &lt;action&gt; first:
    ''' 'error' shows a message box, 'getcredits' extracts &lt;balance&gt;, and any other action
    ''' keeps the fallback text.
    ''' </summary>
    Private Function GetCreditsFromeasysmscySMS()
        Dim sqlx = "SELECT smsProviderID, smsProviderName, smsUserName, smsPassword, smsSecretKey, smsProviderDefault, smsProviderEnabled FROM " &
         "tblSMS WHERE smsProviderName='" & Replace(SMS_Providers(2), "'", "''") & "'"
        Dim dt As DataTable
        dt = RunSqlAccessR(sqlx, -10, 0)
        Dim somethingWentWrongMessage As String
        somethingWentWrongMessage = "Δεν μπορεί να ανακτηθεί"
        If dt.Rows.Count > 0 Then
            Dim xuser As String = dt.Rows(0).Item("smsUserName")
            Dim xpass As String = Decrypt(dt.Rows(0).Item("smsPassword"), "ENCRYPTION_KEY_PLACEHOLDER")

            Dim postData As Byte() = System.Text.Encoding.UTF8.GetBytes("")

            '&useraccount=1234     επιλεγμένη υποομάδα ή χρήστης
            'http://www.easysmscy.sms.gr:9501/api?action=getcredits&username=[ζητείται_τιμή_ή_σημαία_Όνομα_Χρήστη]&password=[ζητείται_τιμή_ή_σημαία_Συνθηματικό]&useraccount=[ζητείται_τιμή_ή_σημαία_Επιλεγμένη_υποομάδα_ή_χρήστης]
            Dim postURL = If("http://145.239.254.193:9501/api?action=getcredits&username=" + Uri.EscapeDataString(xuser) + "&password=" + Uri.EscapeDataString(xpass) + "&useraccount=" + Uri.EscapeDataString(xuser), "")
            ' The username is passed twice, as both username and useraccount.
            Dim objRequest As System.Net.WebRequest = System.Net.WebRequest.Create(postURL)
            objRequest.Method = "POST"
            objRequest.ContentType = "application/xml; charset=utf-8"

            'Post the data
            Using requestStream As System.IO.Stream = objRequest.GetRequestStream()
                requestStream.Write(postData, 0, postData.Length)
                requestStream.Flush()
            End Using

            'Get Response
            Dim scPostResponse As String = String.Empty
            Dim response As System.Net.WebResponse = objRequest.GetResponse()

            Using sr As New System.IO.StreamReader(response.GetResponseStream(), System.Text.Encoding.UTF8)
                scPostResponse = sr.ReadToEnd()
                Dim actionYouHaveRequested As String = ""

                'Get the reply
                Dim myString, stringtoparse, sp As String
                Dim startindex, endindex As Integer

                stringtoparse = scPostResponse
                sp = "<action>"
                myString = Mid(stringtoparse, stringtoparse.IndexOf(sp) + Len(sp) + 1)
                startindex = 1
                endindex = Mid(stringtoparse, stringtoparse.IndexOf(sp) + Len(sp) + 1).IndexOf("</action>")
                If Not endindex = -1 Then actionYouHaveRequested = Mid(myString, startindex, endindex)
                ' On 'error', the code and message are cut out with the same tag steps and shown
                ' to the user. The function still returns the fallback text.
                If actionYouHaveRequested = "error" Then
                    Dim errorCodes As String = ""
                    Dim errorMessages As String = ""

                    stringtoparse = scPostResponse
                    sp = "<errorcode>"
                    myString = Mid(stringtoparse, stringtoparse.IndexOf(sp) + Len(sp) + 1)
                    startindex = 1
                    endindex = Mid(stringtoparse, stringtoparse.IndexOf(sp) + Len(sp) + 1).IndexOf("</errorcode>")
                    If Not endindex = -1 Then errorCodes = Mid(myString, startindex, endindex)

                    stringtoparse = scPostResponse
                    sp = "<errormessage>"
                    myString = Mid(stringtoparse, stringtoparse.IndexOf(sp) + Len(sp) + 1)
                    startindex = 1
                    endindex = Mid(stringtoparse, stringtoparse.IndexOf(sp) + Len(sp) + 1).IndexOf("</errormessage>")
                    If Not endindex = -1 Then errorMessages = Mid(myString, startindex, endindex)
                    MsgBox("Error Code: " + errorCodes + vbNewLine + "Error Message: " + errorMessages, MsgBoxStyle.Critical, "Αποτυχημένη Ανάκτηση Υπολοίπου")
                ElseIf actionYouHaveRequested = "getcredits" Then
                    stringtoparse = scPostResponse
                    ' The raw reply is stored first, so if <balance> has no closing tag the whole
                    ' response text is returned instead of the fallback.
                    somethingWentWrongMessage = stringtoparse
                    sp = "<balance>"
                    myString = Mid(stringtoparse, stringtoparse.IndexOf(sp) + Len(sp) + 1)
                    startindex = 1
                    endindex = Mid(stringtoparse, stringtoparse.IndexOf(sp) + Len(sp) + 1).IndexOf("</balance>")
                    If Not endindex = -1 Then somethingWentWrongMessage = Mid(myString, startindex, endindex)
                End If
            End Using
        End If
        Return somethingWentWrongMessage
    End Function

    ''' <summary>
    ''' Same request and parsing as GetCreditsFromMicroSMS with batchid=testlog added to the query.
    ''' Only the &lt;credits&gt; value is taken from the reply.
    ''' </summary>
    Private Function GetCreditsAndLogsForBatchFromMicroSMS()  'Όλα
        Dim sqlx = "SELECT smsProviderID, smsProviderName, smsUserName, smsPassword, smsSecretKey, smsProviderDefault, smsProviderEnabled FROM " &
         "tblSMS WHERE smsProviderName='" & Replace(SMS_Providers(1), "'", "''") & "'"
        Dim dt As DataTable
        dt = RunSqlAccessR(sqlx, -10, 0)
        Dim somethingWentWrongMessage As String
        somethingWentWrongMessage = "Δεν μπορεί να ανακτηθεί"
        If dt.Rows.Count > 0 Then
            Dim xuser As String = dt.Rows(0).Item("smsUserName")
            Dim xpass As String = Decrypt(dt.Rows(0).Item("smsPassword"), "ENCRYPTION_KEY_PLACEHOLDER")

            Dim postData As Byte() = System.Text.Encoding.UTF8.GetBytes("")

            Dim postURL = If("https://api.microsms.net/getapilogsinter.asp?batchid=testlog&usr=" + Uri.EscapeDataString(xuser) + "&psw=" + Uri.EscapeDataString(xpass), "")
            Dim objRequest As System.Net.WebRequest = System.Net.WebRequest.Create(postURL)
            objRequest.Method = "POST"
            objRequest.ContentType = "application/xml; charset=utf-8"

            'Post the data
            Using requestStream As System.IO.Stream = objRequest.GetRequestStream()
                requestStream.Write(postData, 0, postData.Length)
                requestStream.Flush()
            End Using

            'Get Response
            Dim scPostResponse As String = String.Empty
            Dim response As System.Net.WebResponse = objRequest.GetResponse()

            Using sr As New System.IO.StreamReader(response.GetResponseStream(), System.Text.Encoding.UTF8)
                scPostResponse = sr.ReadToEnd()
                Dim stringtoparse = scPostResponse
                Dim myString As String
                Dim startindex As Integer
                Dim endindex As Integer
                Dim sp As String = "<credits>"
                myString = Mid(stringtoparse, stringtoparse.IndexOf(sp) + Len(sp) + 1)
                startindex = 1
                endindex = Mid(stringtoparse, stringtoparse.IndexOf(sp) + Len(sp) + 1).IndexOf("</credits>")
                If Not endindex = -1 Then somethingWentWrongMessage = Mid(myString, startindex, endindex)
            End Using
        End If
        Return somethingWentWrongMessage
    End Function

    ''' <summary>
    ''' Like the batch variant, but with a fixed msgid in the query. Again only &lt;credits&gt; is
    ''' returned.
    ''' </summary>
    Private Function GetCreditsAndLogsForMessageIDFromMicroSMS() 'for a specific msgID
        Dim sqlx = "SELECT smsProviderID, smsProviderName, smsUserName, smsPassword, smsSecretKey, smsProviderDefault, smsProviderEnabled FROM " &
         "tblSMS WHERE smsProviderName='" & Replace(SMS_Providers(1), "'", "''") & "'"
        Dim dt As DataTable
        dt = RunSqlAccessR(sqlx, -10, 0)
        Dim somethingWentWrongMessage As String
        somethingWentWrongMessage = "Δεν μπορεί να ανακτηθεί"
        If dt.Rows.Count > 0 Then
            Dim xuser As String = dt.Rows(0).Item("smsUserName")
            Dim xpass As String = Decrypt(dt.Rows(0).Item("smsPassword"), "ENCRYPTION_KEY_PLACEHOLDER")

            Dim postData As Byte() = System.Text.Encoding.UTF8.GetBytes("")

            Dim postURL = "https://api.microsms.net/getapilogsinter.asp?usr=" + Uri.EscapeDataString(xuser) + "&psw=" + Uri.EscapeDataString(xpass) + "&msgid=37694"
            Dim objRequest As System.Net.WebRequest = System.Net.WebRequest.Create(postURL)
            objRequest.Method = "POST"
            objRequest.ContentType = "application/xml; charset=utf-8"

            'Post the data
            Using requestStream As System.IO.Stream = objRequest.GetRequestStream()
                requestStream.Write(postData, 0, postData.Length)
                requestStream.Flush()
            End Using

            'Get Response
            Dim scPostResponse As String = String.Empty
            Dim response As System.Net.WebResponse = objRequest.GetResponse()

            Using sr As New System.IO.StreamReader(response.GetResponseStream(), System.Text.Encoding.UTF8)
                scPostResponse = sr.ReadToEnd()
                Dim stringtoparse = scPostResponse
                Dim myString As String
                Dim startindex As Integer
                Dim endindex As Integer
                Dim sp As String = "<credits>"
                myString = Mid(stringtoparse, stringtoparse.IndexOf(sp) + Len(sp) + 1)
                startindex = 1
                endindex = Mid(stringtoparse, stringtoparse.IndexOf(sp) + Len(sp) + 1).IndexOf("</credits>")
                If Not endindex = -1 Then somethingWentWrongMessage = Mid(myString, startindex, endindex)
            End Using
        End If
        Return somethingWentWrongMessage
    End Function

    ''' <summary>
    ''' The fourth provider's balance comes back as plain text, not XML. The value is everything
    ''' after 'BALANCE:' to the end of the reply.
    ''' </summary>
    Private Function GetCreditsFromgtdigital()
        Dim sqlx = "SELECT smsProviderID, smsProviderName, smsUserName, smsPassword, smsSecretKey, smsProviderDefault, smsProviderEnabled FROM " &
         "tblSMS WHERE smsProviderName='" & Replace(SMS_Providers(3), "'", "''") & "'"
        Dim dt As DataTable
        dt = RunSqlAccessR(sqlx, -10, 0)
        Dim somethingWentWrongMessage As String
        somethingWentWrongMessage = "Δεν μπορεί να ανακτηθεί"
        If dt.Rows.Count > 0 Then
            Dim xuser As String = dt.Rows(0).Item("smsUserName")
            Dim xpass As String = Decrypt(dt.Rows(0).Item("smsPassword"), "ENCRYPTION_KEY_PLACEHOLDER")

            Dim postData As Byte() = System.Text.Encoding.UTF8.GetBytes("")

            'https://www.goldentelemedia.com/themmapps/services/sendmultymsgv2.aspx?user=[username]&password=[pass]&status=balance
            Dim postURL = "https://www.goldentelemedia.com/themmapps/services/sendmultymsgv2.aspx?user=" + Uri.EscapeDataString(xuser) + "&password=" + Uri.EscapeDataString(xpass) + "&status=balance"
            Dim objRequest As System.Net.WebRequest = System.Net.WebRequest.Create(postURL)
            objRequest.Method = "POST"
            objRequest.ContentType = "application/xml; charset=utf-8"

            'Post the data
            Using requestStream As System.IO.Stream = objRequest.GetRequestStream()
                requestStream.Write(postData, 0, postData.Length)
                requestStream.Flush()
            End Using

            'Get Response
            Dim scPostResponse As String = String.Empty
            Dim response As System.Net.WebResponse = objRequest.GetResponse()

            Using sr As New System.IO.StreamReader(response.GetResponseStream(), System.Text.Encoding.UTF8)
                scPostResponse = sr.ReadToEnd()
                Dim stringtoparse = scPostResponse
                Dim myString As String
                Dim sp As String = "BALANCE:"
                ' Example: in 'OK BALANCE:150', 'BALANCE:' is at 0-based 3, and 3 + 8 + 1 = 12, so
                ' Mid from 12 gives '150'. Any trailing whitespace or line break in the reply is
                ' kept.
                myString = Mid(stringtoparse, stringtoparse.IndexOf(sp) + Len(sp) + 1)
                ' The marker's presence is tested on its own because Mid can return text even when
                ' the marker is absent. An empty value after the marker also keeps the fallback.
                If stringtoparse.IndexOf(sp) >= 0 AndAlso myString.Length > 0 Then somethingWentWrongMessage = myString
            End Using
        End If
        Return somethingWentWrongMessage
    End Function

    ''' <summary>
    ''' Uses the WebsmsService proxy instead of a raw HTTP request: it authenticates first, then
    ''' asks for credits with Token.
    ''' </summary>
    Private Function GetCreditsFromWebSMS()
        Dim sqlx = "SELECT smsProviderID, smsProviderName, smsUserName, smsPassword, smsSecretKey, smsProviderDefault, smsProviderEnabled FROM " &
         "tblSMS WHERE smsProviderName='" & Replace(SMS_Providers(4), "'", "''") & "'"
        Dim dt As DataTable
        dt = RunSqlAccessR(sqlx, -10, 0)
        Dim somethingWentWrongMessage As String
        somethingWentWrongMessage = "Δεν μπορεί να ανακτηθεί"
        If dt.Rows.Count > 0 Then
            Dim xuser As String = dt.Rows(0).Item("smsUserName")
            Dim xpass As String = Decrypt(dt.Rows(0).Item("smsPassword"), "ENCRYPTION_KEY_PLACEHOLDER")

            Dim Username As String = xuser
            Dim Password As String = xpass
            Dim Token As String = ""
            Dim errormsg As String = ""
            Dim WebService As New cy.com.websms.www.WebsmsService
            ' Authenticate is outside the Try, so an exception it throws reaches the caller; only
            ' failures in getCredits are caught.
            WebService.Authenticate(Username, Password, Token, errormsg)
            Dim Credits As String

            Try
                Credits = WebService.getCredits(Token)
                ' The string from getCredits is returned unparsed.
                somethingWentWrongMessage = Credits
            Catch ex As Exception
                ' Shows errormsg as it stands after Authenticate, and the fallback text is
                ' returned.
                MsgBox("Message from WebSMS: " & errormsg, MsgBoxStyle.OkOnly, "Σφάλμα")
            End Try
        End If
        Return somethingWentWrongMessage
    End Function

    ''' <summary>
    ''' Credits for the sixth provider, from the same kind of endpoint as the second provider and
    ''' parsed the same way between &lt;credits&gt; tags.
    ''' </summary>
    Private Function GetCreditsFromsendmesms() 'Όλα
        Dim sqlx = "SELECT smsProviderID, smsProviderName, smsUserName, smsPassword, smsSecretKey, smsProviderDefault, smsProviderEnabled FROM " &
         "tblSMS WHERE smsProviderName='" & Replace(SMS_Providers(5), "'", "''") & "'"
        Dim dt As DataTable
        dt = RunSqlAccessR(sqlx, -10, 0)
        Dim somethingWentWrongMessage As String
        somethingWentWrongMessage = "Δεν μπορεί να ανακτηθεί"
        If dt.Rows.Count > 0 Then
            Dim xuser As String = dt.Rows(0).Item("smsUserName")
            Dim xpass As String = Decrypt(dt.Rows(0).Item("smsPassword"), "ENCRYPTION_KEY_PLACEHOLDER")

            Dim postData As Byte() = System.Text.Encoding.UTF8.GetBytes("")

            ' Unlike the two other lookups for this provider, the query carries no msgid or
            ' batchid.
            Dim postURL = If("http://sms.sendmesms.eu/getapilogsinter.asp?usr=" + Uri.EscapeDataString(xuser) + "&psw=" + Uri.EscapeDataString(xpass), "")
            Dim objRequest As System.Net.WebRequest = System.Net.WebRequest.Create(postURL)
            objRequest.Method = "POST"
            objRequest.ContentType = "application/xml; charset=utf-8"

            'Post the data
            Using requestStream As System.IO.Stream = objRequest.GetRequestStream()
                requestStream.Write(postData, 0, postData.Length)
                requestStream.Flush()
            End Using

            'Get Response
            Dim scPostResponse As String = String.Empty
            Dim response As System.Net.WebResponse = objRequest.GetResponse()

            Using sr As New System.IO.StreamReader(response.GetResponseStream(), System.Text.Encoding.UTF8)
                scPostResponse = sr.ReadToEnd()
                Dim stringtoparse = scPostResponse
                Dim myString As String
                Dim startindex As Integer
                Dim endindex As Integer
                Dim sp As String = "<credits>"
                myString = Mid(stringtoparse, stringtoparse.IndexOf(sp) + Len(sp) + 1)
                startindex = 1
                endindex = Mid(stringtoparse, stringtoparse.IndexOf(sp) + Len(sp) + 1).IndexOf("</credits>")
                If Not endindex = -1 Then somethingWentWrongMessage = Mid(myString, startindex, endindex)
            End Using
        End If
        Return somethingWentWrongMessage
    End Function

    ''' <summary>
    ''' Batch variant for the sixth provider, with batchid=testlog. Like GetCreditsFromsendmesms, it
    ''' returns only the &lt;credits&gt; value.
    ''' </summary>
    Private Function GetCreditsAndLogsForBatchFromsendmesms()  'Όλα
        Dim sqlx = "SELECT smsProviderID, smsProviderName, smsUserName, smsPassword, smsSecretKey, smsProviderDefault, smsProviderEnabled FROM " &
         "tblSMS WHERE smsProviderName='" & Replace(SMS_Providers(5), "'", "''") & "'"
        Dim dt As DataTable
        dt = RunSqlAccessR(sqlx, -10, 0)
        Dim somethingWentWrongMessage As String
        somethingWentWrongMessage = "Δεν μπορεί να ανακτηθεί"
        If dt.Rows.Count > 0 Then
            Dim xuser As String = dt.Rows(0).Item("smsUserName")
            Dim xpass As String = Decrypt(dt.Rows(0).Item("smsPassword"), "ENCRYPTION_KEY_PLACEHOLDER")

            Dim postData As Byte() = System.Text.Encoding.UTF8.GetBytes("")

            Dim postURL = If("http://sms.sendmesms.eu/getapilogsinter.asp?batchid=testlog&usr=" + Uri.EscapeDataString(xuser) + "&psw=" + Uri.EscapeDataString(xpass), "")
            Dim objRequest As System.Net.WebRequest = System.Net.WebRequest.Create(postURL)
            objRequest.Method = "POST"
            objRequest.ContentType = "application/xml; charset=utf-8"

            'Post the data
            Using requestStream As System.IO.Stream = objRequest.GetRequestStream()
                requestStream.Write(postData, 0, postData.Length)
                requestStream.Flush()
            End Using

            'Get Response
            Dim scPostResponse As String = String.Empty
            Dim response As System.Net.WebResponse = objRequest.GetResponse()

            Using sr As New System.IO.StreamReader(response.GetResponseStream(), System.Text.Encoding.UTF8)
                scPostResponse = sr.ReadToEnd()
                Dim stringtoparse = scPostResponse
                Dim myString As String
                Dim startindex As Integer
                Dim endindex As Integer
                Dim sp As String = "<credits>"
                myString = Mid(stringtoparse, stringtoparse.IndexOf(sp) + Len(sp) + 1)
                startindex = 1
                endindex = Mid(stringtoparse, stringtoparse.IndexOf(sp) + Len(sp) + 1).IndexOf("</credits>")
                If Not endindex = -1 Then somethingWentWrongMessage = Mid(myString, startindex, endindex)
            End Using
        End If
        ' The fallback text comes back when the tblSMS row is missing or the reply has no closed
        ' <credits> element.
        Return somethingWentWrongMessage
    End Function

End Class
