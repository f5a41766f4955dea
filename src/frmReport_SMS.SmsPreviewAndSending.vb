' Builds and sends SMS notices to parents about one day's absences and late arrivals, working from
' the date in dtpTotals. The preview routines parse the period text boxes, query the matching
' students, compose a Greek message that names the weekday and the periods, and open frmSMS with
' the matching contacts ticked so the user can review the message and send it. The first-period
' routines send without a preview. They reject dates whose weekday does not format in Greek, query
' period 1, collect each student's numbers and the permanent recipients' numbers from
' tblSMSGroups, and pass them to the send routine of the default provider named in tblSMS. In
' every path, a key made of "AM suffix, Surname, Name" ties each query row to its tree node and
' its telephone.
Imports System.Data.OleDb
Partial Public Class frmReport_SMS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both period boxes are parsed before anything is queried. A non-Nothing PeriodsAfter counts
    ''' as invalid input: the matching error label is shown and the routine stops, so the preview
    ''' form opens only when both boxes parse cleanly.
    ''' </summary>
    Private Sub PreviewSMS_Absent()

        Dim PeriodsAbsent As Integer() = Nothing
        Dim PeriodsPlusOnePr As Integer() = Nothing
        ' PeriodsAfter is the only error signal, and the second parse reuses it. That second parse
        ' is reached only when the first one left PeriodsAfter as Nothing.
        Dim PeriodsAfter As Integer() = Nothing : GetAbOrPrPeriods(txtAbForPeriod.Text, PeriodsAbsent, PeriodsAfter)

        If Not IsNothing(PeriodsAfter) Then
            lblErrorAb.Visible = True
            Exit Sub
        Else
            lblErrorAb.Visible = False
            ' EΛΕΓΧΟΣ για τις Ενδιάμεσες Απουσίες.
            GetAbOrPrPeriods(txtPrForPeriod.Text, PeriodsPlusOnePr, PeriodsAfter)
            ' Any non-Nothing value at this point comes from the intermediate-period text box, so
            ' it is reported on lblErrorPr and not on lblErrorAb.
            If Not IsNothing(PeriodsAfter) Then
                lblErrorPr.Visible = True
                Exit Sub
            Else
                lblErrorPr.Visible = False

                ' With no absence periods, the routine continues only when "at least one absence"
                ' is ticked. In that case the query runs with PeriodsAbsent set to Nothing.
                If IsNothing(PeriodsAbsent) And chkAtleastOneAb.Checked = False Then
                    Exit Sub
                End If

                Dim AtleastOnePr As Boolean = chkAtleastOnePr.Checked
                Dim AtleastOneAb As Boolean = chkAtleastOneAb.Checked
                Dim ShowExcPerm As Boolean = chkShowExcusePermit.Checked

                Dim dt As DataTable = Nothing
                ' The date goes to the query helper as a yyyy/MM/dd string, and the three checkbox
                ' values go to it unchanged.
                dt = GetAbsentsMatchingCriteria(PeriodsAbsent, PeriodsPlusOnePr, AtleastOnePr, AtleastOneAb, dtpTotals.Value.ToString("yyyy/MM/dd"), ShowExcPerm)

                Dim arrPeriodsAbsentNum As String() = Nothing : Dim strPeriodsAbsentNum As String = Nothing
                If Not IsNothing(PeriodsAbsent) Then
                    ' Example: PeriodsAbsent {2, 4} becomes the text "2, 4", which is used only by
                    ' the multi-period wordings.
                    arrPeriodsAbsentNum = PeriodsAbsent.Select(Function(x) x.ToString()).ToArray()
                    strPeriodsAbsentNum = Join(arrPeriodsAbsentNum, ", ")
                End If

                Dim strSMS As String = ""
                ' Έλεγχος για Απουσίες.
                If Not IsNothing(PeriodsAbsent) Then
                    ' Four wordings are chosen by two tests: one period or several, and whether
                    ' intermediate periods were given. For example, {3} with no intermediate
                    ' periods ends "την 3η περίοδο.", and {2, 4} with intermediate periods ends
                    ' "σε ενδιάμεση περίοδο κατά τις περιόδους 2, 4."
                    If PeriodsAbsent.Length = 1 _
                And IsNothing(PeriodsPlusOnePr) Then
                        strSMS = "Το παιδί σας τη(ν) " & dtpTotals.Value.ToString("dddd, dd/MM") & " απουσίασε από την τάξη την " & PeriodsAbsent(0) & "η περίοδο."
                    ElseIf PeriodsAbsent.Length > 1 _
                And IsNothing(PeriodsPlusOnePr) Then
                        strSMS = "Το παιδί σας τη(ν) " & dtpTotals.Value.ToString("dddd, dd/MM") & " απουσίασε από την τάξη κατά τις περιόδους " & strPeriodsAbsentNum & "."
                    ElseIf PeriodsAbsent.Length = 1 _
                And Not IsNothing(PeriodsPlusOnePr) Then
                        strSMS = "Το παιδί σας τη(ν) " & dtpTotals.Value.ToString("dddd, dd/MM") & " απουσίασε από την τάξη σε ενδιάμεση περίοδο την " & PeriodsAbsent(0) & "η περίοδο."
                    ElseIf PeriodsAbsent.Length > 1 _
                And Not IsNothing(PeriodsPlusOnePr) Then
                        strSMS = "Το παιδί σας τη(ν) " & dtpTotals.Value.ToString("dddd, dd/MM") & " απουσίασε από την τάξη σε ενδιάμεση περίοδο κατά τις περιόδους " & strPeriodsAbsentNum & "."
                    End If
                End If
                ' This replaces any wording chosen above. When PeriodsAbsent is Nothing, it is the
                ' only text the message can have.
                If chkAtleastOneAb.Checked = True Then
                    strSMS = "Το παιδί σας τη(ν) " & dtpTotals.Value.ToString("dddd, dd/MM") & " απουσίασε από την τάξη μια ή περισσότερες περιόδους."
                End If

                Dim frm As New frmSMS
                frm.txtSMS.Text = strSMS

                ' The tree must be filled before any CheckNode call, because CheckNode searches
                ' frm.tvContacts.Nodes for each student key.
                frm.TreeViewFill()

                Dim HasCheckedNodes As Boolean = False 'Δεν έχει Τουλάχιστον έναν μαθητή με Checkbox.

                Dim arrNodes() As String = Nothing

                ' A student with rows for several periods produces the same key each time and is
                ' listed only once. The key is the last AM_Length characters of AM, followed by
                ' the surname and the first name.
                For Each r As DataRow In dt.Rows
                    Dim strStudent As String = Strings.Right(r("AM"), AM_Length) & " " & r("Επίθετο") & " " & r("Όνομα")
                    If IsNothing(arrNodes) Then
                        ReDim arrNodes(0)
                        arrNodes(arrNodes.Count - 1) = strStudent
                    Else
                        If Not arrNodes.Contains(strStudent) Then
                            ' The array grows by one slot, and Preserve keeps the keys already
                            ' stored.
                            ReDim Preserve arrNodes(arrNodes.Count)
                            arrNodes(arrNodes.Count - 1) = strStudent
                        End If
                    End If
                Next

                ' arrNodes is still Nothing only when the query returned no rows, which leads to
                ' the "no students" message below.
                If Not IsNothing(arrNodes) Then
                    For Each strNodeText As String In arrNodes
                        ' If CheckNode returns True for at least one student, the preview is
                        ' shown. If it returns True for none, the user is told that no student has
                        ' a registered telephone.
                        If CheckNode(frm.tvContacts.Nodes, strNodeText, False) Then
                            HasCheckedNodes = True
                        End If
                    Next

                    If HasCheckedNodes Then
                        ' ShowDialog blocks until the user closes the SMS form, and the form is
                        ' disposed after that.
                        frm.ShowDialog()
                        frm.Dispose()
                    Else
                        MsgBox("Δεν υπάρχει καταχωρημένο τηλέφωνο για κανένα μαθητή/τρια." & vbCrLf & "Η αποστολή του μηνύματος δεν μπορεί να πραγματοποιηθεί.", MsgBoxStyle.Information, "Δεν υπάρχει τηλέφωνο.")
                    End If
                Else
                    MsgBox("Δεν υπάρχουν μαθητές για αποστολή μηνύματος.", MsgBoxStyle.Information, "Ακύρωση αποστολής.")
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Follows the same flow as the absence preview, but for late arrivals. It has one period box
    ''' parsed by GetDelPeriods and no intermediate-period or "at least one" options, and it stops
    ''' quietly when no delay periods were entered.
    ''' </summary>
    Private Sub PreviewSMS_Delay()


        Dim PeriodsDelay As Integer() = Nothing
        Dim PeriodsAfter As Integer() = Nothing : GetDelPeriods(txtDelForPeriod.Text, PeriodsDelay, PeriodsAfter)
        If Not IsNothing(PeriodsAfter) Then
            lblErrorDel.Visible = True
            Exit Sub
        Else
            lblErrorDel.Visible = False
            'EΛΕΓΧΟΣ για Καθυστερήσεις.
            If IsNothing(PeriodsDelay) Then Exit Sub
            Dim dt As DataTable = Nothing
            dt = GetDelaysMatchingCriteria(PeriodsDelay, dtpTotals.Value.ToString("yyyy/MM/dd"))

            Dim arrPeriodsDelNum As String() : Dim strPeriodsDelNum As String = Nothing
            ' PeriodsDelay cannot be Nothing here, because the routine has already exited in that
            ' case.
            arrPeriodsDelNum = PeriodsDelay.Select(Function(x) x.ToString()).ToArray()
            strPeriodsDelNum = Join(arrPeriodsDelNum, ", ")

            Dim strSMS As String = ""
            ' Example: {1} gives "την 1η περίοδο.", and {1, 3} gives "κατά τις περιόδους 1, 3."
            If PeriodsDelay.Length = 1 Then
                strSMS = "Το παιδί σας τη(ν) " & dtpTotals.Value.ToString("dddd, dd/MM") & " καθυστέρησε να μπεί στην τάξη την " & PeriodsDelay(0) & "η περίοδο."
            ElseIf PeriodsDelay.Length > 1 Then
                strSMS = "Το παιδί σας τη(ν) " & dtpTotals.Value.ToString("dddd, dd/MM") & " καθυστέρησε να μπεί στην τάξη κατά τις περιόδους " & strPeriodsDelNum & "."
            End If

            Dim frm As New frmSMS
            frm.txtSMS.Text = strSMS

            frm.TreeViewFill()

            Dim HasCheckedNodes As Boolean = False 'Δεν έχει Τουλάχιστον έναν μαθητή με Checkbox.

            Dim arrNodes() As String = Nothing

            ' Builds the same deduplicated student keys as the absence preview, so that the keys
            ' match the node text in the contacts tree.
            For Each r As DataRow In dt.Rows
                Dim strStudent As String = Strings.Right(r("AM"), AM_Length) & " " & r("Επίθετο") & " " & r("Όνομα")
                If IsNothing(arrNodes) Then
                    ReDim arrNodes(0)
                    arrNodes(arrNodes.Count - 1) = strStudent
                Else
                    If Not arrNodes.Contains(strStudent) Then
                        ReDim Preserve arrNodes(arrNodes.Count)
                        arrNodes(arrNodes.Count - 1) = strStudent
                    End If
                End If
            Next

            If Not IsNothing(arrNodes) Then
                For Each strNodeText As String In arrNodes
                    If CheckNode(frm.tvContacts.Nodes, strNodeText, False) Then
                        HasCheckedNodes = True
                    End If
                Next

                If HasCheckedNodes Then
                    frm.ShowDialog()
                    frm.Dispose()
                Else
                    MsgBox("Δεν υπάρχει καταχωρημένο τηλέφωνο για κανένα μαθητή/τρια." & vbCrLf & "Η αποστολή του μηνύματος δεν μπορεί να πραγματοποιηθεί.", MsgBoxStyle.Information, "Δεν υπάρχει τηλέφωνο.")
                End If
            Else
                MsgBox("Δεν υπάρχουν μαθητές για αποστολή μηνύματος.", MsgBoxStyle.Information, "Ακύρωση αποστολής.")
            End If


        End If

    End Sub

    ''' <summary>
    ''' One handler serves both tab pages. It counts how many pages of TabControl1 are visible at
    ''' the moment the event fires.
    ''' </summary>
    Private Sub TabPage_VisibleChanged(sender As Object, e As EventArgs) Handles TabPage1.VisibleChanged, TabPage2.VisibleChanged
        ' Ο Σκοπός της ρουτίνας αυτής είναι να φορτώσει τα δεδομένα του snapshot
        ' στο φόρμ αυτό μόνο και μόνο όταν το ζητήσει ο Χρήστης, δηλαδή όταν γίνει
        ' Το Click του αντίστοιχου tabpage του TabControl1.

        Dim cnt As Integer = 0

        For Each Page As TabPage In TabControl1.TabPages
            If Page.Visible = True Then cnt += 1
        Next

        ' The totals grid is loaded only when exactly one page is visible. Events raised while no
        ' page is visible, or while more than one is, do not reload it.
        If cnt = 1 Then LoaddgvTotals()

    End Sub

    ''' <summary>
    ''' Passes the date from the picker and a local error flag to the first-period absence sender.
    ''' </summary>
    Private Sub BtnSMS1per_Click(sender As Object, e As EventArgs) Handles btnSMS1per.Click
        Dim dt As DateTime = dtpTotals.Value
        Dim HasErrors As Boolean = False
        SendSMSAbsenceFirstPeriod(dt, HasErrors)
    End Sub

    ''' <summary>
    ''' The weekday name comes from dt.ToString("dddd") under the current culture. The function
    ''' returns True only when that name is one of the seven Greek names in the array, so under any
    ''' non-Greek culture every date fails. This keeps the weekday written into the message text in
    ''' Greek.
    ''' </summary>
    Private Function IsDayGreek(ByVal dt As DateTime) As Boolean
        ' H ρουτίνα αυτή επιστρέφει True, εάν η ημέρα που δοθεί ως όρισμα 
        ' τυγχάνει να είναι γνωστή ως ελληνική ημέρα.
        IsDayGreek = True
        Dim dt_parts As String() = {"Δευτέρα", "Τρίτη", "Τετάρτη", "Πέμπτη", "Παρασκευή", "Σάββατο", "Κυριακή"}
        If Not dt_parts.Contains(dt.ToString("dddd")) Then IsDayGreek = False
        Return IsDayGreek
    End Function
    ''' <summary>
    ''' Runs the whole first-period absence send with no preview form. It checks the day, queries
    ''' the period 1 absences, builds the single-period wording, resolves telephone numbers, adds
    ''' the permanent recipients and dispatches to the default provider.
    ''' </summary>
    Public Sub SendSMSAbsenceFirstPeriod(ByVal dt As DateTime, Optional ByRef HasErrors As Boolean = False)
        ' Αποστολή SMS απουσίας για το πρώτο δίωρο.Ο Παραλήπτες του είναι μόνιμοι παραλήπτες όπως 
        ' αυτοί έχουν οριστεί από τον Χρήστη μέσα από το κατάλληλο Tree-View με checboxes.
        ' dt: Η ημέρα για την οποία αποστέλλονται τα SMS. (Συνήθως είναι η Σημερινή, αλλά όχι αποκλειστικά,
        ' π.χ. μπορεί να γίνει αποστολή για προ 2μήνοχρονες απουσίες...)

        Dim ErrMsg As String

        ' A weekday that does not format in Greek sets HasErrors and stops before any query or
        ' send.
        If Not IsDayGreek(dt) Then
            HasErrors = True
            Exit Sub
        End If

        Dim PeriodsAbsent As Integer() = Nothing : Dim PeriodsPlusOnePr As Integer() = Nothing
        ' Period 1 is requested. PeriodsPlusOnePr stays Nothing, so only the single-period wording
        ' applies.
        Dim PeriodsAfter As Integer() = Nothing : GetAbOrPrPeriods(1, PeriodsAbsent, PeriodsAfter)

        ' A parse error returns here without changing HasErrors.
        If Not IsNothing(PeriodsAfter) Then
            ErrMsg = PeriodsAfter.ToString
            Exit Sub
        Else
            Dim AtleastOnePr As Boolean = False
            Dim AtleastOneAb As Boolean = False
            Dim dt_RS As DataTable = Nothing
            ' Both "at least one" flags and the excuse/permit option are False, so the query asks
            ' only for absences in the requested period.
            dt_RS = GetAbsentsMatchingCriteria(PeriodsAbsent, PeriodsPlusOnePr, AtleastOnePr, AtleastOneAb, dt.ToString("yyyy/MM/dd"), False)

            ' When no student matches, nothing is sent and HasErrors keeps the value the caller
            ' gave it.
            If dt_RS.Rows.Count = 0 Then Exit Sub

            Dim arrPeriodsAbsentNum As String() = Nothing : Dim strPeriodsAbsentNum As String = Nothing
            If Not IsNothing(PeriodsAbsent) Then
                arrPeriodsAbsentNum = PeriodsAbsent.Select(Function(x) x.ToString()).ToArray()
                strPeriodsAbsentNum = Join(arrPeriodsAbsentNum, ", ")
            End If

            ' With PeriodsAbsent holding period 1, the message ends "την 1η περίοδο."
            Dim strSMS As String = ""
            ' Ελεγχος για Απουσίες.
            If Not IsNothing(PeriodsAbsent) Then strSMS = "Το παιδί σας τη(ν) " & dt.ToString("dddd, dd/MM") & " απουσίασε από την τάξη την " & PeriodsAbsent(0) & "η περίοδο."

            If AtleastOneAb = True Then
                strSMS = "Το παιδί σας τη(ν) " & dt.ToString("dddd, dd/MM") & " απουσίασε από την τάξη μια ή περισσότερες περιόδους."
            End If

            ' Διαβάζομε τα στοιχεία μας.
            Dim sCommand = "SELECT smsProviderName FROM tblSMS Where smsProviderDefault=1"
            ' Reads the provider flagged as default. Having none is reported as an error before
            ' any numbers are gathered.
            Dim dt_Provider As DataTable = RunSqlAccessR(sCommand, -10, 0)

            ' Ελεγχος για default smsProvider.
            If dt_Provider.Rows.Count = 0 Then
                ErrMsg = "Δεν έχει ρυθμιστεί παροχέας αποστολής μηνυμάτων. παρακαλώ επικοινωνήστε με το διαχειριστή του συστήματος."
                HasErrors = True
                Exit Sub
            Else
                ' If more than one row is flagged as default, the first row returned is used.
                Dim smsProviderDefault As String = dt_Provider.Rows(0)("smsProviderName") 'Ορίζεται μοναδικός.

                Dim SMSTextBody As String = strSMS

                Dim arrNodes() As String = Nothing

                For Each r As DataRow In dt_RS.Rows
                    ' Leading zeros are kept, so an AM ending "0042" gives the key "0042
                    ' Surname Name", as in the preview and delay paths, and GetTelephone
                    ' receives this form.
                    Dim strStudent As String = Strings.Right(r("AM").ToString, AM_Length) & " " & r("Επίθετο") & " " & r("Όνομα")
                    If IsNothing(arrNodes) Then
                        ReDim arrNodes(0)
                        arrNodes(arrNodes.Count - 1) = strStudent
                    Else
                        If Not arrNodes.Contains(strStudent) Then
                            ReDim Preserve arrNodes(arrNodes.Count)
                            arrNodes(arrNodes.Count - 1) = strStudent
                        End If
                    End If
                Next

                ' Turns the student keys into distinct telephone numbers through GetTelephone.
                Dim DistinctTelMobilePhone As String() = GetCheckedChildNodesTelephones(arrNodes)

                ' Selects the non-empty Arguments values from tblSMSGroups. It keeps only the rows
                ' whose itemnumber begins with the same first character as the row labelled
                ' 'Μόνιμοι Παραλήπτες', which are the permanent recipients.
                Dim sqlCommand_Ext As String = "  SELECT Arguments From tblSMSGroups WHERE Arguments<>'' And LEFT(itemnumber,1) in (SELECT LEFT(itemnumber,1) FROM tblSMSGroups WHERE ItemText='Μόνιμοι Παραλήπτες')"
                Dim dt_rs_Ext As DataTable = RunSqlAccessR(sqlCommand_Ext, -10, 0)
                ' Each permanent recipient's Arguments value is appended after the students'
                ' numbers by growing the array one slot at a time. These values are not checked
                ' against the numbers already in the array.
                For Each r_ext As DataRow In dt_rs_Ext.Rows
                    'Έχουν δοθεί αριθμοί εξωτ. χρήστη και από μόνιμους παραλήπτες.
                    If IsNothing(DistinctTelMobilePhone) Then
                        ReDim DistinctTelMobilePhone(0)
                        DistinctTelMobilePhone(0) = r_ext("Arguments")
                    Else
                        ReDim Preserve DistinctTelMobilePhone(DistinctTelMobilePhone.Length)
                        DistinctTelMobilePhone(DistinctTelMobilePhone.Length - 1) = r_ext("Arguments")
                    End If
                Next

                ' The provider name must equal one entry of SMS_Providers exactly. A name that
                ' matches none sets HasErrors and exits without sending. HasErrors is passed ByRef
                ' to the chosen routine, so the caller's flag also reflects what that routine
                ' reports.
                Select Case smsProviderDefault
                    Case SMS_Providers(0) 'CYTA
                        SendSMSCyta(DistinctTelMobilePhone, SMSTextBody, 0, True, HasErrors)
                    Case SMS_Providers(1) 'Microsms
                        SendSMSmicrosms(DistinctTelMobilePhone, SMSTextBody, 0, True, HasErrors)
                    Case SMS_Providers(2) 'Easysmscy
                        SendSMSeasysmscy(DistinctTelMobilePhone, SMSTextBody, 0, True, HasErrors)
                    Case SMS_Providers(3) 'GTdigital
                        SendSMSgtDigital(DistinctTelMobilePhone, SMSTextBody, 0, True, HasErrors)
                    Case SMS_Providers(4) 'WebSMS
                        SendSMSWebSMS(DistinctTelMobilePhone, SMSTextBody, 0, True, HasErrors)
                    Case SMS_Providers(5) 'SMSREP
                        SendSMSsendmesms(DistinctTelMobilePhone, SMSTextBody, 0, True, HasErrors)
                    Case Else
                        ErrMsg = "Δεν έχει ρυθμιστεί παροχέας αποστολής μηνυμάτων. παρακαλώ επικοινωνήστε με το διαχειριστή του συστήματος."
                        HasErrors = True
                        Exit Sub
                End Select

                ErrMsg = "Τέλος Αποστολής μηνύματος."
            End If
        End If

    End Sub

    ''' <summary>
    ''' Looks up each student key with GetTelephone and builds a list with no repeated numbers. An
    ''' empty result adds nothing.
    ''' </summary>
    Private Function GetCheckedChildNodesTelephones(ByVal NodesToCheckText As String()) As String()
        Dim Recipients As New List(Of String)
        If Not IsNothing(NodesToCheckText) Then
            For Each strNodeText As String In NodesToCheckText
                Dim strTelMobile As String = GetTelephone(strNodeText, 0)
                If strTelMobile <> "" Then
                    ' A result with no comma is a single number and is added if it is not already
                    ' present.
                    If Not strTelMobile.Contains(",") Then
                        If Not Recipients.Contains(strTelMobile) Then
                            Recipients.Add(strTelMobile)
                        End If
                    Else
                        ' A comma-separated result is split into its parts, and each part is added
                        ' if it is not already present. For example, "A,B" for one student and "B"
                        ' for another give A and B once each.
                        Dim strNmbs As String() = Split(strTelMobile, ",")
                        For Each strValue In strNmbs
                            If Not Recipients.Contains(strValue) Then
                                Recipients.Add(strValue)
                            End If
                        Next
                    End If
                End If
            Next
        End If
        ' When the input array is Nothing or no student has a number, the result is an empty
        ' array.
        Return Recipients.ToArray
    End Function

    Private Sub BtnSMSDELAY1per_Click(sender As Object, e As EventArgs) Handles btnSMSDELAY1per.Click
        Dim dt As DateTime = dtpTotals.Value
        Dim HasErrors As Boolean = False
        SendSMSDelayFirstPeriod(dt, HasErrors)
    End Sub

    ''' <summary>
    ''' Mirrors SendSMSAbsenceFirstPeriod, but uses the period 1 delays from GetDelPeriods and
    ''' GetDelaysMatchingCriteria. The day check, provider lookup, recipient collection and dispatch
    ''' follow the same rules.
    ''' </summary>
    Public Sub SendSMSDelayFirstPeriod(ByVal dt As DateTime, Optional ByRef HasErrors As Boolean = False)
        ' Αποστολή SMS καθυστερήσεων για το πρώτο δίωρο.Αποστολή στους μόνιμους παραλήπτες,
        ' όπως αυτοί έχουν καθοριστει από τον Χρήστη στο κατάλληλο TreeView με checkboxes.
        ' dt: Η ημέρα για την οποία αποστέλλονται τα SMS. (Συνήθως είναι η Σημερινή, αλλά όχι αποκλειστικά,
        ' π.χ. μπορεί να γίνει αποστολή για προ- 2μήνοχρονες απουσίες...)

        Dim ErrMsg As String

        ' A non-Greek weekday sets HasErrors and stops before any query or send.
        If Not IsDayGreek(dt) Then
            HasErrors = True
            Exit Sub
        End If

        Dim PeriodsDelay As Integer() = Nothing
        Dim PeriodsAfter As Integer() = Nothing : GetDelPeriods(1, PeriodsDelay, PeriodsAfter)
        ' A parse error returns without changing HasErrors.
        If Not IsNothing(PeriodsAfter) Then
            ErrMsg = PeriodsAfter.ToString
            Exit Sub
        Else
            Dim dt_RS As DataTable = GetDelaysMatchingCriteria(PeriodsDelay, dt.ToString("yyyy/MM/dd"))

            ' When no student was late in period 1, nothing is sent.
            If dt_RS.Rows.Count = 0 Then Exit Sub

            Dim arrPeriodsDelNum As String() : Dim strPeriodsDelNum As String = Nothing
            arrPeriodsDelNum = PeriodsDelay.Select(Function(x) x.ToString()).ToArray()
            strPeriodsDelNum = Join(arrPeriodsDelNum, ", ")

            Dim strSMS As String = ""
            ' Only period 1 is requested, so just the single-period wording is built, ending "την
            ' 1η περίοδο."
            If PeriodsDelay.Length = 1 Then
                strSMS = "Το παιδί σας τη(ν) " & dt.ToString("dddd, dd/MM") & " καθυστέρησε να μπεί στην τάξη την " & PeriodsDelay(0) & "η περίοδο."
            End If

            'Ελεγχος για ενεργό Πάροχο.
            Dim sCommand = "SELECT smsProviderName FROM tblSMS Where smsProviderDefault=1"
            Dim dt_Provider As DataTable = RunSqlAccessR(sCommand, -10, 0)
            ' With no default provider row, the routine sets HasErrors and returns before any
            ' numbers are gathered.
            If dt_Provider.Rows.Count = 0 Then
                ErrMsg = "Δεν έχει ρυθμιστεί παροχέας αποστολής μηνυμάτων. παρακαλώ επικοινωνήστε με το διαχειριστή του συστήματος."
                HasErrors = True
                Exit Sub
            Else
                Dim smsProviderDefault As String = dt_Provider.Rows(0)("smsProviderName") 'Ορίζεται μοναδικός.

                Dim SMSTextBody As String = strSMS

                Dim arrNodes() As String = Nothing

                For Each r As DataRow In dt_RS.Rows
                    ' Uses the same student key format as the absence paths, so that GetTelephone
                    ' receives identical text.
                    Dim strStudent As String = Strings.Right(r("AM"), AM_Length) & " " & r("Επίθετο") & " " & r("Όνομα")
                    If IsNothing(arrNodes) Then
                        ReDim arrNodes(0)
                        arrNodes(arrNodes.Count - 1) = strStudent
                    Else
                        If Not arrNodes.Contains(strStudent) Then
                            ReDim Preserve arrNodes(arrNodes.Count)
                            arrNodes(arrNodes.Count - 1) = strStudent
                        End If
                    End If
                Next

                Dim DistinctTelMobilePhone As String() = GetCheckedChildNodesTelephones(arrNodes)

                ' Adds the same permanent recipients as the absence send, using the same
                ' tblSMSGroups query.
                Dim sqlCommand_Ext As String = "  SELECT Arguments From tblSMSGroups WHERE Arguments<>'' And LEFT(itemnumber,1) in (SELECT LEFT(itemnumber,1) FROM tblSMSGroups WHERE ItemText='Μόνιμοι Παραλήπτες')"
                Dim dt_rs_Ext As DataTable = RunSqlAccessR(sqlCommand_Ext, -10, 0)
                For Each r_ext As DataRow In dt_rs_Ext.Rows
                    'Έχουν δοθεί αριθμοί εξωτ. χρήστη και από μόνιμους παραλήπτες.
                    If IsNothing(DistinctTelMobilePhone) Then
                        ReDim DistinctTelMobilePhone(0)
                        DistinctTelMobilePhone(0) = r_ext("Arguments")
                    Else
                        ReDim Preserve DistinctTelMobilePhone(DistinctTelMobilePhone.Length)
                        DistinctTelMobilePhone(DistinctTelMobilePhone.Length - 1) = r_ext("Arguments")
                    End If
                Next

                ' Dispatches exactly as in the absence send. A name that matches no SMS_Providers
                ' entry sets HasErrors.
                Select Case smsProviderDefault
                    Case SMS_Providers(0) 'CYTA
                        SendSMSCyta(DistinctTelMobilePhone, SMSTextBody, 0, True, HasErrors)
                    Case SMS_Providers(1) 'Microsms
                        SendSMSmicrosms(DistinctTelMobilePhone, SMSTextBody, 0, True, HasErrors)
                    Case SMS_Providers(2) 'Easysmscy
                        SendSMSeasysmscy(DistinctTelMobilePhone, SMSTextBody, 0, True, HasErrors)
                    Case SMS_Providers(3) 'GTdigital
                        SendSMSgtDigital(DistinctTelMobilePhone, SMSTextBody, 0, True, HasErrors)
                    Case SMS_Providers(4) 'WebSMS
                        SendSMSWebSMS(DistinctTelMobilePhone, SMSTextBody, 0, True, HasErrors)
                    Case SMS_Providers(5) 'SMSREP
                        SendSMSsendmesms(DistinctTelMobilePhone, SMSTextBody, 0, True, HasErrors)
                    Case Else
                        ErrMsg = "Δεν έχει ρυθμιστεί παροχέας αποστολής μηνυμάτων. παρακαλώ επικοινωνήστε με το διαχειριστή του συστήματος."
                        HasErrors = True
                        Exit Sub
                End Select

                ErrMsg = "Τέλος Αποστολής μηνύματος."
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passes the picker date and a local error flag to SendSMSDayAbsence.
    ''' </summary>
    Private Sub BtnAbsence_Click(sender As Object, e As EventArgs) Handles btnAbsence.Click
        Dim dt As DateTime = dtpTotals.Value
        Dim HasErrors As Boolean = False
        SendSMSDayAbsence(dt, HasErrors)
    End Sub

End Class
