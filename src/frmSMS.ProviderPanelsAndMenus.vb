Imports System.Net
Imports System.IO

Partial Public Class frmSMS
    Inherits System.Windows.Forms.Form

    Private Function GetCreditsAndLogsForMessageIDFromsendmesms()
        Dim DT As DataTable
        Dim SQL As String
        Dim resp As String

        'Διαβάζω τα στοιχεία που έχω αποθηκεύσει στον πίνακα με τα sms.
        'Υπάρχει ένας πίνακας για να μπορεί εύκολα να αλλάξει και να ανανεωθεί ο κωδικός (π.χ. αλλαγή password, αλλαγή provider υπηρεσίας SMS) 
        'αφού όσα SMS έχουν αποσταλεί αποθηκεύονται διαφορετικά στο αντίστοιχο πεδίο του πίνακα απουσιών.
        'ΠΡΟΣΟΧΗ ΘΑ ΠΡΕΠΕΙ ΝΑ ΜΗΝ ΕΠΙΤΡΕΠΕΤΕ ΣΤΟΝ ΧΡΗΣΤΗ ΝΑ ΤΡΟΠΟΠΟΙΕΙ ΣΤΟΙΧΕΙΑ ΠΟΥ ΕΧΟΥΝ ΗΔΗ ΑΠΟΣΤΑΛΕΙ SMS.
        SQL = "SELECT smsProviderID, smsProviderName, smsUserName, smsPassword, smsSecretKey, smsProviderDefault, smsProviderEnabled FROM tblSMS WHERE smsProviderName='" & Replace(SMS_Providers(5), "'", "''") & "'"
        DT = RunSqlAccessR(SQL, -10, 0)

        resp = "Δεν μπορεί να ανακτηθεί"

        'ΔΙΑΒΑΖΩ ΤΟ ΠΡΩΤΟ ΡΕΚΟΡ ΤΟΥ ΠΙΝΑΚΑ ΚΑΙ ΕΞΑΓΩ ΤΑ ΣΤΟΙΧΕΙΑ ΣΥΝΔΕΣΗΣ.
        If (DT.Rows.Count > 0) Then
            Dim strUserName As String = CStr(DT.Rows(0).Item("smsUserName"))
            Dim strPassword As String = Decrypt(CStr(DT.Rows(0).Item("smsPassword")), "ENCRYPTION_KEY_PLACEHOLDER")

            ' Στέλνω τα στοιχεία στο site σε δυαδική μορφή.
            Dim Encoding = System.Text.Encoding.UTF8

            Dim data() As Byte = Encoding.GetBytes("")
            Dim AddressString As String = "http://sms.sendmesms.eu/getapilogsinter.asp?usr=" & Uri.EscapeDataString(strUserName) & "&psw=" & Uri.EscapeDataString(strPassword) & "&msgid=37694"
            Dim send As WebRequest = WebRequest.Create(AddressString)

            ' Ορισμός της μεθόδου που θα χρησιμοποιηθεί για την αποστολή (POST)
            ' καθώς και του Content Type (application/xml).
            send.Method = "POST"
            send.ContentType = "application/xml; charset=utf-8"
            Using dataStream As Stream = send.GetRequestStream()
                dataStream.Write(data, 0, data.Length)
                dataStream.Flush()
            End Using

            'Διαβάζω την απάντηση του site
            Dim results As String = String.Empty
            Dim response As WebResponse = send.GetResponse()
            Using reader As New IO.StreamReader(response.GetResponseStream(), System.Text.Encoding.UTF8)
                results = reader.ReadToEnd()
                'Η απάντηση είναι σε XML μορφή. Εντοπίζω την τιμή ανάμεσα στα tags <credits> και </credits>.

                Dim strTmp As String

                strTmp = results
                Dim strStartTag As String = "<credits>"
                Dim strValue As String = Mid(strTmp, strTmp.IndexOf(strStartTag) + Len(strStartTag) + 1)
                Dim intStart As Integer = 1
                Dim intEnd As Integer = Mid(strTmp, strTmp.IndexOf(strStartTag) + Len(strStartTag) + 1).IndexOf("</credits>")
                If Not intEnd = -1 Then
                    'εαν εντοπίσει το εύρος επιστρέφει την τιμή
                    resp = Mid(strValue, intStart, intEnd)
                End If
            End Using
        End If

        GetCreditsAndLogsForMessageIDFromsendmesms = resp
    End Function

    Private Sub CbSMSPROVIDER_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSMSPROVIDER.SelectedIndexChanged
        'Εφόσον επιλεγεί μία υπηρεσία SMS από το combobox cbSMSPROVIDER, εμφανίζω το αντίστοιχο group box που περιέχει τα στοιχεία χρήστη.

        Me.Cursor = Cursors.WaitCursor

        'Υπολογίζει το κόστος ανάλογα με την υπηρεσία SMS που χρησιμοποιείται.
        CalculateSMSTotals()

        'Θέτω το ορατό για όλα τα group box που περιέχουν στοιχεία σύνδεσης και αποστολής SMS ως μη ορατό.
        For Each c As Control In Me.Controls
            If TypeOf c Is GroupBox Then
                c.Visible = False
            End If
        Next

        'Εφόσον επιλεγεί μία υπηρεσία SMS από το combobox cbSMSPROVIDER, εμφανίζω το αντίστοιχο group box που περιέχει τα στοιχεία χρήστη.

        Select Case cbSMSPROVIDER.Text
            Case SMS_Providers(0)
                gbCyta.Visible = True
                LoadCytaRemainingBalance()
            Case SMS_Providers(1)
                gbMicroSat.Visible = True
            Case SMS_Providers(2)
                gbeasysmscy.Visible = True
            Case SMS_Providers(3)
                gbgtdigital.Visible = True
            Case SMS_Providers(4)
                gbWebSMS.Visible = True
            Case SMS_Providers(5)
                gbsendmesms.Visible = True
        End Select

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub LoadCytaRemainingBalance()
        If WebBrowser1 IsNot Nothing Then WebBrowser1.Dispose()
        WebBrowser1 = New WebBrowser With {.ScriptErrorsSuppressed = True}
        WebBrowser1.Navigate("https://www.cyta.com.cy/mycyta")
    End Sub

    Private Sub GbMicroSat_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gbMicroSat.VisibleChanged
        Dim DT As DataTable
        Dim SQL As String

        If gbMicroSat.Visible Then
            RefreshMicrosatCredits()
            'Διαβάζω τα στοιχεία που έχω αποθηκεύσει στον πίνακα με τα sms.
            'Υπάρχει ένας πίνακας για να μπορεί εύκολα να αλλάξει και να ανανεωθεί ο κωδικός (π.χ. αλλαγή password, αλλαγή provider υπηρεσίας SMS) 
            'αφού όσα SMS έχουν αποσταλεί αποθηκεύονται διαφορετικά στο αντίστοιχο πεδίο του πίνακα απουσιών.
            'ΠΡΟΣΟΧΗ ΘΑ ΠΡΕΠΕΙ ΝΑ ΜΗΝ ΕΠΙΤΡΕΠΕΤΕ ΣΤΟΝ ΧΡΗΣΤΗ ΝΑ ΤΡΟΠΟΠΟΙΕΙ ΣΤΟΙΧΕΙΑ ΠΟΥ ΕΧΟΥΝ ΗΔΗ ΑΠΟΣΤΑΛΕΙ SMS.
            SQL = "SELECT smsProviderID, smsProviderName, smsUserName, smsPassword, smsSecretKey, smsProviderDefault, smsProviderEnabled, siteUserName, sitePassword, smsSender, Cost FROM tblSMS WHERE smsProviderName='" & Replace(cbSMSPROVIDER.Text, "'", "''") & "'"
            DT = RunSqlAccessR(SQL, -10, 0)

            'Εμφανίζω το κόστος ανά SMS, εφόσον υπάρχει τιμή στον πίνακα.
            If DT.Rows.Count > 0 AndAlso Not IsDBNull(DT.Rows(0).Item("cost")) Then
                lblMicroSMSCost.Text = CStr(DT.Rows(0).Item("cost"))
            End If
        End If
    End Sub

    Private Sub GbCyta_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gbCyta.VisibleChanged
        Dim DT As DataTable
        Dim SQL As String

        If gbCyta.Visible Then
            'Διαβάζω τα στοιχεία που έχω αποθηκεύσει στον πίνακα με τα sms.
            'Υπάρχει ένας πίνακας για να μπορεί εύκολα να αλλάξει και να ανανεωθεί ο κωδικός (π.χ. αλλαγή password, αλλαγή provider υπηρεσίας SMS) 
            'αφού όσα SMS έχουν αποσταλεί αποθηκεύονται διαφορετικά στο αντίστοιχο πεδίο του πίνακα απουσιών.
            'ΠΡΟΣΟΧΗ ΘΑ ΠΡΕΠΕΙ ΝΑ ΜΗΝ ΕΠΙΤΡΕΠΕΤΕ ΣΤΟΝ ΧΡΗΣΤΗ ΝΑ ΤΡΟΠΟΠΟΙΕΙ ΣΤΟΙΧΕΙΑ ΠΟΥ ΕΧΟΥΝ ΗΔΗ ΑΠΟΣΤΑΛΕΙ SMS.
            SQL = "SELECT smsProviderID, smsProviderName, smsUserName, smsPassword, smsSecretKey, smsProviderDefault, smsProviderEnabled, siteUserName, sitePassword, smsSender, Cost FROM tblSMS WHERE smsProviderName='" & Replace(cbSMSPROVIDER.Text, "'", "''") & "'"
            DT = RunSqlAccessR(SQL, -10, 0)

            'Εμφανίζω το κόστος ανά SMS, εφόσον υπάρχει τιμή στον πίνακα.
            If DT.Rows.Count > 0 AndAlso Not IsDBNull(DT.Rows(0).Item("Cost")) Then
                lblCytaCost.Text = CStr(DT.Rows(0).Item("Cost"))
            End If
        End If
    End Sub

    Private Sub Gbgtdigital_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gbgtdigital.VisibleChanged
        Dim DT As DataTable
        Dim SQL As String

        If gbgtdigital.Visible Then
            RefreshgtDigitalCredits()
            'Διαβάζω τα στοιχεία που έχω αποθηκεύσει στον πίνακα με τα sms.
            'Υπάρχει ένας πίνακας για να μπορεί εύκολα να αλλάξει και να ανανεωθεί ο κωδικός (π.χ. αλλαγή password, αλλαγή provider υπηρεσίας SMS) 
            'αφού όσα SMS έχουν αποσταλεί αποθηκεύονται διαφορετικά στο αντίστοιχο πεδίο του πίνακα απουσιών.
            'ΠΡΟΣΟΧΗ ΘΑ ΠΡΕΠΕΙ ΝΑ ΜΗΝ ΕΠΙΤΡΕΠΕΤΕ ΣΤΟΝ ΧΡΗΣΤΗ ΝΑ ΤΡΟΠΟΠΟΙΕΙ ΣΤΟΙΧΕΙΑ ΠΟΥ ΕΧΟΥΝ ΗΔΗ ΑΠΟΣΤΑΛΕΙ SMS.
            SQL = "SELECT smsProviderID, smsProviderName, smsUserName, smsPassword, smsSecretKey, smsProviderDefault, smsProviderEnabled, siteUserName, sitePassword, smsSender, Cost FROM tblSMS WHERE smsProviderName='" & Replace(cbSMSPROVIDER.Text, "'", "''") & "'"
            DT = RunSqlAccessR(SQL, -10, 0)

            'Εμφανίζω το κόστος ανά SMS, εφόσον υπάρχει τιμή στον πίνακα.
            If DT.Rows.Count > 0 AndAlso Not IsDBNull(DT.Rows(0).Item("cost")) Then
                lblgtdigitalCost.Text = CStr(DT.Rows(0).Item("cost"))
            End If
        End If
    End Sub

    Private Sub GbWebSMS_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gbWebSMS.VisibleChanged
        Dim DT As DataTable
        Dim SQL As String

        If gbWebSMS.Visible Then
            RefreshWebSMSCredits()
            'Διαβάζω τα στοιχεία που έχω αποθηκεύσει στον πίνακα με τα sms.
            'Υπάρχει ένας πίνακας για να μπορεί εύκολα να αλλάξει και να ανανεωθεί ο κωδικός (π.χ. αλλαγή password, αλλαγή provider υπηρεσίας SMS) 
            'αφού όσα SMS έχουν αποσταλεί αποθηκεύονται διαφορετικά στο αντίστοιχο πεδίο του πίνακα απουσιών.
            'ΠΡΟΣΟΧΗ ΘΑ ΠΡΕΠΕΙ ΝΑ ΜΗΝ ΕΠΙΤΡΕΠΕΤΕ ΣΤΟΝ ΧΡΗΣΤΗ ΝΑ ΤΡΟΠΟΠΟΙΕΙ ΣΤΟΙΧΕΙΑ ΠΟΥ ΕΧΟΥΝ ΗΔΗ ΑΠΟΣΤΑΛΕΙ SMS.
            SQL = "SELECT smsProviderID, smsProviderName, smsUserName, smsPassword, smsSecretKey, smsProviderDefault, smsProviderEnabled, siteUserName, sitePassword, smsSender, Cost FROM tblSMS WHERE smsProviderName='" & Replace(cbSMSPROVIDER.Text, "'", "''") & "'"
            DT = RunSqlAccessR(SQL, -10, 0)

            'Εμφανίζω το κόστος ανά SMS, εφόσον υπάρχει τιμή στον πίνακα.
            If DT.Rows.Count > 0 AndAlso Not IsDBNull(DT.Rows(0).Item("cost")) Then
                lblWebSMSCost.Text = CStr(DT.Rows(0).Item("cost"))
            End If
        End If
    End Sub

    Private Sub gbsendmesms_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gbsendmesms.VisibleChanged
        Dim DT As DataTable
        Dim SQL As String

        If gbsendmesms.Visible Then
            RefreshsendmesmsCredits()
            'Διαβάζω τα στοιχεία που έχω αποθηκεύσει στον πίνακα με τα sms.
            'Υπάρχει ένας πίνακας για να μπορεί εύκολα να αλλάξει και να ανανεωθεί ο κωδικός (π.χ. αλλαγή password, αλλαγή provider υπηρεσίας SMS) 
            'αφού όσα SMS έχουν αποσταλεί αποθηκεύονται διαφορετικά στο αντίστοιχο πεδίο του πίνακα απουσιών.
            'ΠΡΟΣΟΧΗ ΘΑ ΠΡΕΠΕΙ ΝΑ ΜΗΝ ΕΠΙΤΡΕΠΕΤΕ ΣΤΟΝ ΧΡΗΣΤΗ ΝΑ ΤΡΟΠΟΠΟΙΕΙ ΣΤΟΙΧΕΙΑ ΠΟΥ ΕΧΟΥΝ ΗΔΗ ΑΠΟΣΤΑΛΕΙ SMS.
            SQL = "SELECT smsProviderID, smsProviderName, smsUserName, smsPassword, smsSecretKey, smsProviderDefault, smsProviderEnabled, siteUserName, sitePassword, smsSender, Cost FROM tblSMS WHERE smsProviderName='" & Replace(cbSMSPROVIDER.Text, "'", "''") & "'"
            DT = RunSqlAccessR(SQL, -10, 0)

            'Εμφανίζω το κόστος ανά SMS, εφόσον υπάρχει τιμή στον πίνακα.
            If DT.Rows.Count > 0 AndAlso Not IsDBNull(DT.Rows(0).Item("cost")) Then
                lblsendmesmsCost.Text = CStr(DT.Rows(0).Item("cost"))
            End If
        End If
    End Sub

    Private Sub ToolStripMenuItem_Settings_EditGroups_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_Settings_EditGroups.Click

        Me.Cursor = Cursors.WaitCursor

        Dim frm As New frmEditSMSGroups
        frm.ShowDialog()
        frm.Dispose()
        frm = Nothing

        TreeViewFill()

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub ToolStripMenuItem_Settings_EditPhoneNumbers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_Settings_EditPhoneNumbers.Click

        Me.Cursor = Cursors.WaitCursor

        Dim frm As New frmEditPhoneNumbers
        frm.ShowDialog()
        frm.Dispose()
        frm = Nothing

        TreeViewFill()

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub TvContacts_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvContacts.Click
        If UpdateCounters = True Then
            'Υπολογίζω το σύνολο των παραληπτών και των μοναδικών τηλεφώνων.
            CalculateTotalAndSingleRecepients()

            'Υπολογίζει το κόστος ανάλογα με την υπηρεσία SMS που χρησιμοποιείται.
            CalculateSMSTotals()

            UpdateCounters = False
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub Rb_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDefault.CheckedChanged, rbStudent.CheckedChanged, rbFather.CheckedChanged, rbMother.CheckedChanged
        If sender.Checked Then
            Me.Cursor = Cursors.WaitCursor
            lblTotalRecepients.Text = GetCheckedChildNodes(tvContacts.Nodes).Count
            lblSingleRecepients.Text = ""
            lblSingleRecepients.Text = GetCheckedChildNodesTelephones(GetCheckedChildNodes(tvContacts.Nodes)).Count
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub TxtSMS_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSMS.TextChanged
        CalculateSMSTotals()
    End Sub
End Class
