' Handles the totals grid's Excel export, refresh and colouring, and sends one day's absence SMS.
' SendSMSDayAbsence checks the date and reads the period settings. It then queries that day's
' absent students and builds a single Greek message. It turns each student into a recipient key,
' passes the keys through GetCheckedChildNodesTelephones, adds the permanent recipients from
' tblSMSGroups, and hands the list to the routine of the default provider stored in tblSMS. The
' caller learns the outcome only through HasErrors.
Partial Public Class frmReport_SMS
    Inherits System.Windows.Forms.Form

    Private Sub cmdExport2Excel_Click(sender As Object, e As EventArgs) Handles cmdExport2Excel.Click
        ' Export Excel 
        Me.Cursor = Cursors.WaitCursor
        ' The wait cursor stays on for the whole export and is reset only after ExportDGVtoExcel
        ' returns.
        ExportDGVtoExcel(dgvTotals)
        Me.Cursor = Cursors.Default
    End Sub


    Private Sub chkShowExcusePermit_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowExcusePermit.CheckedChanged
        ' Toggling the checkbox rebuilds the totals grid.
        LoaddgvTotals()
    End Sub
    Private Sub dgvTotals_DataSourceChanged(sender As Object, e As EventArgs) Handles dgvTotals.DataSourceChanged
        ' Colours are reapplied whenever the grid is bound to a new source, because styles set on
        ' the old rows do not carry over to the new ones.
        AddColours()
    End Sub
#Region "SMS"
    ''' <summary>
    ''' HasErrors is optional and ByRef. It is set True for a non-Greek day or an unknown provider,
    ''' and it is passed on to the chosen sender routine.
    ''' </summary>
    Sub SendSMSDayAbsence(dt As Date, Optional ByRef HasErrors As Boolean = False)
        Dim ReturnMsg As String
        ' Check if Day is Greek
        If Not IsDayGreek(dt) Then
            ' The method returns before any query or message is built.
            HasErrors = True
            Exit Sub
        End If

        Dim Periods() As Integer = Nothing
        ' DaysofWeek is never filled, so the absence query always receives Nothing for it.
        Dim DaysofWeek() As Integer = Nothing
        Dim _ListPeriodofWeekDays() As Integer = Nothing
        GetAbOrPrPeriods(1, Periods, _ListPeriodofWeekDays)
        ' When GetAbOrPrPeriods fills the weekday list, the method stops without sending.
        If IsNothing(_ListPeriodofWeekDays) = False Then
            ReturnMsg = _ListPeriodofWeekDays.ToString
            Exit Sub
        End If

        Dim AbsentsOrPresents As Boolean = False
        Dim Returnvalue As Boolean = True
        Dim tblAbsentsofDay As Data.DataTable = Nothing
        ' Get absent students
        tblAbsentsofDay = GetAbsentsMatchingCriteria(Periods, DaysofWeek, AbsentsOrPresents, _
                                                                      Returnvalue, _
                                                                      dt.ToString("yyyy/MM/dd"), False)
        ' A day with no absentees sends nothing and leaves HasErrors unchanged.
        If tblAbsentsofDay.Rows.Count = 0 Then
            Exit Sub
        End If

        Dim Aperiods() As String = Nothing
        Dim STRAperiods As String = Nothing
        If IsNothing(Periods) = False Then
            Aperiods = Periods.Select(Function(x) x.ToString).ToArray
            STRAperiods = Join(Aperiods, ", ")
        End If
        Dim STRmsgAbsent As String = ""
        If IsNothing(Periods) = False Then
            ' Only the first configured period is named. For example, Periods {3, 5} gives "…την
            ' 3η περίοδο."
            STRmsgAbsent = "Το παιδί σας τη(ν) " & dt.ToString("dddd, dd/MM") & " απουσίασε από την τάξη την " & _
                                                        Periods(0) & "η περίοδο."
        End If
        ' When Returnvalue is True, the generic "one or more periods" text replaces the
        ' single-period text.
        If Returnvalue = True Then
            STRmsgAbsent = "Το παιδί σας τη(ν) " & dt.ToString("dddd, dd/MM") & " απουσίασε από την τάξη μια ή περισσότερες περιόδους."
        End If

        ' ============================== Main Numbers ==============================
        Dim strSelecteSMSProvider As String = "SELECT smsProviderName FROM tblSMS Where smsProviderDefault=1"

        Dim tblSMSs As DataTable = RunSqlAccessR(strSelecteSMSProvider, -10, 0)
        If tblSMSs.Rows.Count = 0 Then
            ReturnMsg = "Δεν έχει ρυθμιστεί παροχέας αποστολής μηνυμάτων. παρακαλώ επικοινωνήστε με το διαχειριστή του συστήματος."
            Exit Sub
        End If

        Dim SMSProvider As String
        ' Only the first row marked as the default provider is used.
        SMSProvider = tblSMSs.Rows.Item(0).Item("smsProviderName")
        Dim ArgumentMessage As String
        ArgumentMessage = STRmsgAbsent
        Dim ArgumentTelephoneNumbers() As String = Nothing
        For Each ab As DataRow In tblAbsentsofDay.Rows
            ' The key is the last AM_Length characters of AM, then surname and first name. For
            ' example, with an AM_Length of 3, AM "00123" gives "123 Surname Name". A student
            ' appearing in several absence rows is added once.
            Dim Argument As String = Strings.Right(ab.Item("AM"), AM_Length) & " " & ab.Item("Επίθετο") & " " & ab.Item("Όνομα")
            If IsNothing(ArgumentTelephoneNumbers) = True Then
                ReDim ArgumentTelephoneNumbers(0)
                ArgumentTelephoneNumbers(ArgumentTelephoneNumbers.Count() - 1) = Argument
            Else
                If ArgumentTelephoneNumbers.Contains(Argument) = False Then
                    ' ReDim Preserve to the current count grows the array by one. A 2-element
                    ' array becomes 3 elements, and the new key goes at index 2.
                    ReDim Preserve ArgumentTelephoneNumbers(ArgumentTelephoneNumbers.Count())
                    ArgumentTelephoneNumbers(ArgumentTelephoneNumbers.Count() - 1) = Argument
                End If
            End If
        Next
        ' ===Choose Telephones to send SMS===
        ArgumentTelephoneNumbers = GetCheckedChildNodesTelephones(ArgumentTelephoneNumbers)
        ' These are the permanent recipients: rows whose itemnumber starts with the same character
        ' as the group titled 'Μόνιμοι Παραλήπτες'. They are added after the filtering call, so
        ' they are always included and are not checked for duplicates.
        Dim ADDsql As String = "  SELECT Arguments From tblSMSGroups WHERE Arguments<>''" & _
                               " And LEFT(itemnumber,1) in (SELECT LEFT(itemnumber,1) FROM tblSMSGroups WHERE ItemText='Μόνιμοι Παραλήπτες')"

        Dim ArgumentsLIST As DataTable = RunSqlAccessR(ADDsql, -10, 0)
        For Each Arguments As DataRow In ArgumentsLIST.Rows
            If IsNothing(ArgumentTelephoneNumbers) = True Then
                ReDim ArgumentTelephoneNumbers(0)
                ArgumentTelephoneNumbers(0) = Arguments.Item("Arguments")
            Else
                ' Extend the array and preserve the values. 
                ReDim Preserve ArgumentTelephoneNumbers(ArgumentTelephoneNumbers.Length)
                ' Assign the new value to the last element in the array. 
                ArgumentTelephoneNumbers(ArgumentTelephoneNumbers.Length - 1) = Arguments.Item("Arguments")
            End If
        Next
        ' The provider is matched by name against the SMS_Providers order. An unknown name exits
        ' without sending and sets HasErrors.
        Select Case SMSProvider
            Case SMS_Providers(0) ' Cyta
                ' Every provider routine receives the same list, message and flags.
                SendSMSCyta(ArgumentTelephoneNumbers, ArgumentMessage, 0, True, HasErrors)
            Case SMS_Providers(1)  'www.microsms.gr
                SendSMSmicrosms(ArgumentTelephoneNumbers, ArgumentMessage, 0, True, HasErrors)
            Case SMS_Providers(2) 'www.easysms.gr
                SendSMSeasysmscy(ArgumentTelephoneNumbers, ArgumentMessage, 0, True, HasErrors)
            Case SMS_Providers(3) 'www.gdigital.gr
                SendSMSgtDigital(ArgumentTelephoneNumbers, ArgumentMessage, 0, True, HasErrors)
            Case SMS_Providers(4) 'www.websms.com.cy 
                SendSMSWebSMS(ArgumentTelephoneNumbers, ArgumentMessage, 0, True, HasErrors)
            Case SMS_Providers(5) 'sendmesms.com
                SendSMSsendmesms(ArgumentTelephoneNumbers, ArgumentMessage, 0, True, HasErrors)

            Case Else
                ReturnMsg = "Δεν έχει ρυθμιστεί παροχέας αποστολής μηνυμάτων. παρακαλώ επικοινωνήστε με το διαχειριστή του συστήματος."
                HasErrors = True
                Exit Sub
        End Select
        ReturnMsg = "Τέλος Αποστολής μηνύματος."
    End Sub

#End Region

End Class
