' Handles the student registration form's paired Yes/No check boxes, its print and settings menus,
' the duplicate check on the registration number (AM), and the Excel and CSV exports. Each Yes/No
' pair is kept mutually exclusive by a handler that detaches itself while it sets the partner box.
' Most pairs also enable a linked text box only while Yes is checked, and clear it otherwise.
' Typing an AM triggers a database lookup, and the AM is copied into the three registration-number
' boxes only when it is empty or not used by another student. Printing reads the card type from
' the Settings table and calls one of several print routines, and the exports query the
' registration tables and pass the resulting DataTables to ExportExcel.
Partial Public Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

    Private Sub ChkStudentHealthProblems_Yes_No_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStudentHealthProblems_Yes.CheckedChanged, chkStudentHealthProblems_No.CheckedChanged
        ' Both handlers are detached while the partner box is set, so the partner's CheckedChanged
        ' does not re-enter this method; they are attached again at the end so later clicks are
        ' handled.
        RemoveHandler chkStudentHealthProblems_Yes.CheckedChanged, AddressOf ChkStudentHealthProblems_Yes_No_CheckedChanged
        RemoveHandler chkStudentHealthProblems_No.CheckedChanged, AddressOf ChkStudentHealthProblems_Yes_No_CheckedChanged
        ' The sender is matched by its Name, and the partner is set to the opposite of the clicked
        ' box: checking Yes unchecks No, and unchecking Yes checks No, so one of the two ends up
        ' checked.
        Select Case sender.Name
            Case "chkStudentHealthProblems_Yes"
                chkStudentHealthProblems_No.Checked = Not chkStudentHealthProblems_Yes.Checked
            Case "chkStudentHealthProblems_No"
                chkStudentHealthProblems_Yes.Checked = Not chkStudentHealthProblems_No.Checked
        End Select
        ' The details box is usable only while Yes is checked, and its text is wiped whenever it
        ' is disabled, so a No answer never keeps earlier details.
        txtStudentHealthProblems.Enabled = chkStudentHealthProblems_Yes.Checked
        If txtStudentHealthProblems.Enabled = False Then
            txtStudentHealthProblems.Text = ""
        End If
        AddHandler chkStudentHealthProblems_Yes.CheckedChanged, AddressOf ChkStudentHealthProblems_Yes_No_CheckedChanged
        AddHandler chkStudentHealthProblems_No.CheckedChanged, AddressOf ChkStudentHealthProblems_Yes_No_CheckedChanged
    End Sub

    Private Sub ChkStudentHealthProblems_Contact_Yes_No_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStudentHealthProblems_Contact_No.CheckedChanged, chkStudentHealthProblems_Contact_Yes.CheckedChanged
        ' Same pattern as the health-problems pair: detach, set the opposite box, enable or clear
        ' the contact text box, then reattach.
        RemoveHandler chkStudentHealthProblems_Contact_Yes.CheckedChanged, AddressOf ChkStudentHealthProblems_Contact_Yes_No_CheckedChanged
        RemoveHandler chkStudentHealthProblems_Contact_No.CheckedChanged, AddressOf ChkStudentHealthProblems_Contact_Yes_No_CheckedChanged
        Select Case sender.Name
            Case "chkStudentHealthProblems_Contact_Yes"
                chkStudentHealthProblems_Contact_No.Checked = Not chkStudentHealthProblems_Contact_Yes.Checked
            Case "chkStudentHealthProblems_Contact_No"
                chkStudentHealthProblems_Contact_Yes.Checked = Not chkStudentHealthProblems_Contact_No.Checked
        End Select
        txtStudentHealthProblems_Contact.Enabled = chkStudentHealthProblems_Contact_Yes.Checked
        If txtStudentHealthProblems_Contact.Enabled = False Then
            txtStudentHealthProblems_Contact.Text = ""
        End If
        AddHandler chkStudentHealthProblems_Contact_Yes.CheckedChanged, AddressOf ChkStudentHealthProblems_Contact_Yes_No_CheckedChanged
        AddHandler chkStudentHealthProblems_Contact_No.CheckedChanged, AddressOf ChkStudentHealthProblems_Contact_Yes_No_CheckedChanged
    End Sub

    Private Sub ChkPublicHelp_Any_Yes_No_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPublicHelp_Any_No.CheckedChanged, chkPublicHelp_Any_Yes.CheckedChanged
        ' Same pattern for the public-help pair and its text box.
        RemoveHandler chkPublicHelp_Any_Yes.CheckedChanged, AddressOf ChkPublicHelp_Any_Yes_No_CheckedChanged
        RemoveHandler chkPublicHelp_Any_No.CheckedChanged, AddressOf ChkPublicHelp_Any_Yes_No_CheckedChanged
        Select Case sender.Name
            Case "chkPublicHelp_Any_Yes"
                chkPublicHelp_Any_No.Checked = Not chkPublicHelp_Any_Yes.Checked
            Case "chkPublicHelp_Any_No"
                chkPublicHelp_Any_Yes.Checked = Not chkPublicHelp_Any_No.Checked
        End Select
        txtPublicHelp_Any.Enabled = chkPublicHelp_Any_Yes.Checked
        If txtPublicHelp_Any.Enabled = False Then
            txtPublicHelp_Any.Text = ""
        End If
        AddHandler chkPublicHelp_Any_Yes.CheckedChanged, AddressOf ChkPublicHelp_Any_Yes_No_CheckedChanged
        AddHandler chkPublicHelp_Any_No.CheckedChanged, AddressOf ChkPublicHelp_Any_Yes_No_CheckedChanged
    End Sub

    Private Sub ChkPublicHelp_EEE_Yes_No_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPublicHelp_EEE_No.CheckedChanged, chkPublicHelp_EEE_Yes.CheckedChanged
        ' This pair only keeps the two boxes opposite; no text box depends on it.
        RemoveHandler chkPublicHelp_EEE_Yes.CheckedChanged, AddressOf ChkPublicHelp_EEE_Yes_No_CheckedChanged
        RemoveHandler chkPublicHelp_EEE_No.CheckedChanged, AddressOf ChkPublicHelp_EEE_Yes_No_CheckedChanged
        Select Case sender.Name
            Case "chkPublicHelp_EEE_Yes"
                chkPublicHelp_EEE_No.Checked = Not chkPublicHelp_EEE_Yes.Checked
            Case "chkPublicHelp_EEE_No"
                chkPublicHelp_EEE_Yes.Checked = Not chkPublicHelp_EEE_No.Checked
        End Select
        AddHandler chkPublicHelp_EEE_Yes.CheckedChanged, AddressOf ChkPublicHelp_EEE_Yes_No_CheckedChanged
        AddHandler chkPublicHelp_EEE_No.CheckedChanged, AddressOf ChkPublicHelp_EEE_Yes_No_CheckedChanged
    End Sub

    Private Sub ChkFacilities_Yes_No_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFacilities_No.CheckedChanged, chkFacilities_Yes.CheckedChanged
        ' Same detach, toggle, enable or clear, and reattach pattern, for the facilities pair.
        RemoveHandler chkFacilities_Yes.CheckedChanged, AddressOf ChkFacilities_Yes_No_CheckedChanged
        RemoveHandler chkFacilities_No.CheckedChanged, AddressOf ChkFacilities_Yes_No_CheckedChanged
        Select Case sender.Name
            Case "chkFacilities_Yes"
                chkFacilities_No.Checked = Not chkFacilities_Yes.Checked
            Case "chkFacilities_No"
                chkFacilities_Yes.Checked = Not chkFacilities_No.Checked
        End Select
        txtFacilities.Enabled = chkFacilities_Yes.Checked
        If txtFacilities.Enabled = False Then
            txtFacilities.Text = ""
        End If
        AddHandler chkFacilities_Yes.CheckedChanged, AddressOf ChkFacilities_Yes_No_CheckedChanged
        AddHandler chkFacilities_No.CheckedChanged, AddressOf ChkFacilities_Yes_No_CheckedChanged
    End Sub

    Private Sub ChkOtherProblems_Yes_No_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOtherProblems_No.CheckedChanged, chkOtherProblems_Yes.CheckedChanged
        ' Same pattern, for the other-problems pair and its text box.
        RemoveHandler chkOtherProblems_Yes.CheckedChanged, AddressOf ChkOtherProblems_Yes_No_CheckedChanged
        RemoveHandler chkOtherProblems_No.CheckedChanged, AddressOf ChkOtherProblems_Yes_No_CheckedChanged
        Select Case sender.Name
            Case "chkOtherProblems_Yes"
                chkOtherProblems_No.Checked = Not chkOtherProblems_Yes.Checked
            Case "chkOtherProblems_No"
                chkOtherProblems_Yes.Checked = Not chkOtherProblems_No.Checked
        End Select
        txtOtherProblems.Enabled = chkOtherProblems_Yes.Checked
        If txtOtherProblems.Enabled = False Then
            txtOtherProblems.Text = ""
        End If
        AddHandler chkOtherProblems_Yes.CheckedChanged, AddressOf ChkOtherProblems_Yes_No_CheckedChanged
        AddHandler chkOtherProblems_No.CheckedChanged, AddressOf ChkOtherProblems_Yes_No_CheckedChanged
    End Sub

    Private Sub MnuFile_Print_Default_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Print_Default.Click
        ' Resets the shared print fields PrintAll_A, PrintPrevYear and prevID so this print starts
        ' from a known state, then requests page 1.
        PrintAll_A = False
        PrintPrevYear = False
        prevID = -1
        Clicked_PrintCard2018(1)
    End Sub

    Private Sub Clicked_PrintCard2018(ByVal PageToPrint As Integer)
        ' IsLimitedPrint becomes true only when Settings has a row whose PrintNewCard is non-null
        ' and true, and it is used only by the fallback FilePrint call.
        Dim IsLimitedPrint As Boolean = False
        Dim SQL As String = "SELECT PrintNewCard FROM Settings"
        Dim dt As DataTable = RunSqlAccessR(SQL, -10, 0)
        If dt.Rows.Count > 0 AndAlso IsDBNull(dt.Rows(0)("PrintNewCard")) = False Then
            If CBool(dt.Rows(0)("PrintNewCard")) = True Then IsLimitedPrint = True
        End If

        SQL = "SELECT CardToPrint FROM Settings"
        dt = RunSqlAccessR(SQL, -10, 0)
        ' A null CardToPrint stays 0, which falls to Case Else.
        Dim CardToPrint As Integer = 0
        If IsDBNull(dt.Rows(0)("CardToPrint")) = False Then
            CardToPrint = CInt(dt.Rows(0)("CardToPrint"))
        End If
        ' Chooses the print routine by card type. For example, CardToPrint = 3 calls
        ' FilePrint2018_lim, 9 calls FilePrintAbsenceCustom, and 0, 4 or any other unlisted value
        ' calls FilePrint with the flag read above.
        Select Case CardToPrint
            Case 1, 2, 5
                FilePrint2018(PageToPrint)
            Case 3
                FilePrint2018_lim(PageToPrint)
            Case 8, 9, 10
                FilePrintAbsenceCustom(PageToPrint)
            Case Else
                FilePrint(IsLimitedPrint, PageToPrint)
        End Select
    End Sub

    Private Sub MnuSettings_Options_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSettings_Options.Click
        Me.Cursor = Cursors.WaitCursor
        Dim ChildForm As FrmGeneralSettings = My.Forms.FrmGeneralSettings
        Dim TabP As TabPage
        ' Keeps only TabPage8, so this menu opens general settings with just that tab. The pages
        ' are walked on a copy of the list, since each removal changes the collection.
        For Each TabP In ChildForm.TabControl1.TabPages.Cast(Of TabPage).ToList()
            If TabP.Name = "TabPage8" Then Continue For
            ChildForm.TabControl1.TabPages.Remove(TabP)
        Next
        ' ShowDialog blocks until the settings form closes, and the form is then disposed. Because
        ' it is the My.Forms default instance, the next access creates a new form with all of its
        ' tabs again.
        ChildForm.ShowDialog()
        ChildForm.Dispose()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub TxtStudentAM_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtStudentAM.TextChanged
        ' Runs on every text change, so each keystroke queries the database. When the AM is
        ' rejected, the registration-number boxes keep their previous value.
        Dim isValid As Boolean = IsAMValid()
        If isValid = True Then
            txtRegistrationNumber.Text = txtStudentAM.Text
            txtRegistrationNumber2.Text = txtStudentAM.Text
            txtRegistrationNumber3.Text = txtStudentAM.Text
        End If
    End Sub

    ''' <summary>
    ''' Returns True for an empty AM or for one held by no other student. Otherwise it shows a
    ''' warning and returns False.
    ''' </summary>
    Private Function IsAMValid() As Boolean
        Dim str As String = txtStudentAM.Text
        If str.Length > 0 Then
            ' Joins student rows with their registration rows for this AM and excludes the student
            ' being edited (_StudentID), so a record does not clash with itself. Single quotes in
            ' the typed text are doubled to keep the SQL string literal intact.
            Dim SQLstr As String = "" &
            "SELECT tblRegistration_Students.AM,LastName,FirstName,SchoolYear,RegDate,Registrant,reSchoolYear,reRegDate,reRegistrant " &
            "FROM tblRegistration_Students JOIN " &
            "(SELECT AM,SchoolYear,RegDate,Registrant,reSchoolYear,reRegDate,reRegistrant FROM tblRegistration_Registration WHERE AM='" & str.Replace("'", "''") & "') " &
            "AS Set1 ON Set1.AM=tblRegistration_Students.AM WHERE tblRegistration_Students.AM='" & str.Replace("'", "''") & "' AND tblRegistration_StudentsID<>" & _StudentID

            Dim dt As DataTable = RunSqlAccessR(SQLstr, -10, 0)
            ' No other student has this AM.
            If dt.Rows.Count = 0 Then Return True

            Dim isFound As Boolean = False
            ' Scans from the newest school year backwards to find the most recent registration to
            ' report. With a server year of 2024, i = 1 gives "2024-2025", i = 0 gives
            ' "2023-2024", and so on down to i = -9 giving "2014-2015", 11 years in all.
            Dim nowYear As Integer = GetDateTimeFromSQLServer.Year
            Dim SchoolYear As String = ""
            Dim Registrant As String = ""
            Dim RegDate As String = ""
            Dim Result() As DataRow = Nothing
            Dim i As Integer = 1
            While isFound = False And i > -10
                SchoolYear = CStr(nowYear + (i - 1)) & "-" & CStr(nowYear + i)
                ' Within each year, a re-registration (reSchoolYear) is checked before an original
                ' registration (SchoolYear), and each branch reads its own registrant and date
                ' columns.
                Result = dt.Select("reSchoolYear='" & SchoolYear & "'")
                isFound = Result.Count > 0
                If isFound Then
                    Registrant = CStr(Result(0)("reRegistrant"))
                    ' Abbreviated day and month names are used for a re-registration date.
                    RegDate = CDate(Result(0)("reRegDate")).ToString("ddd, dd MMM yyyy")
                Else
                    SchoolYear = CStr(nowYear + (i - 1)) & "-" & CStr(nowYear + i)
                    Result = dt.Select("SchoolYear='" & SchoolYear & "'")
                    isFound = Result.Count > 0
                    If isFound Then
                        Registrant = CStr(Result(0)("Registrant"))
                        ' Full day and month names are used here, unlike the abbreviated format
                        ' for re-registrations.
                        RegDate = CDate(Result(0)("RegDate")).ToString("dddd, dd MMMM yyyy")
                    End If
                End If
                i -= 1
            End While
            ' Result holds the last Select, so it is non-empty only if some year in the scanned
            ' range matched. In that case the warning names the student, the registrant and the
            ' date; otherwise a shorter warning without details is shown.
            If IsNothing(Result) = False AndAlso Result.Count > 0 Then
                With Result(0)
                    MessageBox.Show("" &
                "Ο Αριθμός Μητρώου που πληκτρολογήσατε χρησιμοποιείται ήδη." & vbCrLf &
                .Item("AM") & " " & .Item("LastName") & " " & .Item("FirstName") & vbCrLf &
                "Η εγγραφή έγινε από: " & vbCrLf & Registrant & " την " & RegDate & " " & vbCrLf &
                "Παρακαλώ ελέγξετε και διορθώστε",
                "Διπλός Αριθμός Μητρώου", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End With
            Else
                MessageBox.Show("" &
                "Ο Αριθμός Μητρώου που πληκτρολογήσατε χρησιμοποιείται ήδη." & vbCrLf &
                "Παρακαλώ ελέγξετε και διορθώστε",
                "Διπλός Αριθμός Μητρώου", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If
            ' Both warning paths reject the AM.
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub ChkCustomField_Yes_No_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCustomField1_Yes.CheckedChanged, chkCustomField2_Yes.CheckedChanged, chkCustomField3_Yes.CheckedChanged, chkCustomField4_Yes.CheckedChanged, chkCustomField5_Yes.CheckedChanged, chkCustomField1_No.CheckedChanged, chkCustomField2_No.CheckedChanged, chkCustomField3_No.CheckedChanged, chkCustomField4_No.CheckedChanged, chkCustomField5_No.CheckedChanged
        ' The partner box is found by name, so a sender without a name is ignored.
        If sender.name = "" Then Exit Sub
        Dim TabP As TabPage = TabControl1.TabPages("TabPage10")
        Dim BaseString As String = ""
        ' A name ending in "s" is a Yes box. Its first 15 characters form the base, so
        ' "chkCustomField3_Yes" gives the partner "chkCustomField3_No", and "chkCustomField3_No"
        ' (ending in "o") gives "chkCustomField3_Yes". The 15-character cut fits the single-digit
        ' fields 1 to 5 handled here.
        If Strings.Right(sender.name, 1) = "s" Then
            BaseString = Strings.Left(sender.name, 15) & "_No"
        Else
            BaseString = Strings.Left(sender.name, 15) & "_Yes"
        End If
        ' The partner must be a direct child of TabPage10. Only the partner's handler is detached
        ' while it is set opposite to the sender, so the change does not bounce back.
        Dim theCheckBox As CheckBox = CType(TabP.Controls(BaseString), CheckBox)
        RemoveHandler theCheckBox.CheckedChanged, AddressOf ChkCustomField_Yes_No_CheckedChanged
        theCheckBox.Checked = Not sender.Checked
        AddHandler theCheckBox.CheckedChanged, AddressOf ChkCustomField_Yes_No_CheckedChanged
    End Sub
    Private Sub ExportToExcel(ByVal AllCaps As Boolean)
        ' The school year comes from the server's current year, for example 2024 gives
        ' "2024-2025". The query selects students whose first registration or re-registration
        ' falls in that year.
        Dim schoolYear As Integer = GetDateTimeFromSQLServer.Year
        Dim StrYears As String = schoolYear & "-" & (schoolYear + 1)
        ' Columns get Greek headers and dates use CONVERT style 111 (yyyy/mm/dd). A
        ' re-registration date of 1900-01-01 is shown blank, LargeFamily '0' becomes FALSE and any
        ' other value TRUE, and the SMS mobile is chosen by DefaultTel: 1 for student, 2 for
        ' father, 3 or 5 for mother, otherwise '0'.
        Dim SQLstr As String = "SELECT 
       [Class] AS Τάξη
      ,[Segment] AS Τμήμα
      ,[LastName] AS Επώνυμο
      ,[FirstName] AS Όνομα
      ,[tblRegistration_Students].[AM] AS Μητρώο
      ,[tblRegistration_Students].[OMP] AS [Προσ/λισμός-Κατ/νση]
      ,[SchoolYear] AS [Σχ. Έτος Εγγραφής]
      ,[reSchoolYear] AS [Σχ. Έτος Εγγραφής - (Επανεγγραφή)]
      ,CONVERT(VARCHAR,[RegDate],111) AS [Ημ/νία Εγγραφής]
      ,CASE reRegDate WHEN '01/01/1900' THEN '' ELSE CONVERT(VARCHAR,[reRegDate],111) END AS [Ημ/νία Εγγραφής - (Επανεγγραφή)]
      ,reSegment AS [Τμήμα - (Επανεγγραφή)]
      ,[FatherLastName] AS [Επώνυμο Πατέρα]
      ,[FatherName] AS [Όνομα Πατέρα]
      ,[F_Profession] AS [Επάγγελμα Πατέρα]
      ,[F_Origin] AS [Χώρα Κατ. Πατέρα]
      ,[F_Origin_Town] AS [Τόπος Κατ. Πατέρα]
      ,[MotherLastName] AS [Επώνυμο Μητέρας]
      ,[MotherName] AS [Όνομα Μητέρας]
      ,[M_Profession] AS [Επάγγελμα Μητέρας]
      ,[M_Origin] AS [Χώρα Κατ. Μητέρας]
      ,[M_Origin_Town] AS [Τόπος Κατ. Μητέρας]
	  ,CASE LargeFamily WHEN '0' THEN 'FALSE' ELSE 'TRUE' END AS [Πολύτεκνη Οικ.]
      ,[GuardianLastName] AS [Επώνυμο Κηδεμόνα]
      ,[GuardianName] AS [Όνομα Κηδεμόνα]
      ,[HomeAddress] AS [Διεύθυνση (1)]
      ,[PostalCode] AS [Τ.Κ. (1)]
      ,[TownVillage] AS [Πόλη (1)]
      ,[HomeLandLine] AS [Τηλέφωνο (1)]
      ,[StMobNo] AS [Κινητό (1) - Μαθητή]
      ,[F_MobPhone] AS [Κινητό (2) - Πατέρα]
      ,[M_MobPhone] AS [Κινητό (3) - Μητέρας]
        ,CASE
				  WHEN DefaultTel=1 THEN StMobNo
				  WHEN DefaultTel=2 THEN F_MobPhone
				  WHEN DefaultTel=3 THEN M_MobPhone
                    WHEN DefaultTel=5 THEN M_MobPhone
				  ELSE '0' 
				  END AS [Κινητό SMS]
      ,[stEmail] AS [e-Mail (1) - Μαθητή]
      ,[F_Email] AS [e-Mail (2) - Πατέρα]
      ,[M_Email] AS [e-Mail (3) - Μητέρας]
      ,[Sex] AS Φύλο
      ,CONVERT(VARCHAR,[DateOfBirth],111) AS [Ημ/νία Γέννησης]
	  ,YEAR(DateOfBirth) AS [Έτος Γέννησης]
      ,[BirthPlace] AS [Τόπος Γέννησης]
      ,[Nationality] AS [Εθνικότητα]
      ,[Citizenship] AS [Υπηκοότητα]
      ,[ReligiousStatus] AS [Θρήσκευμα]
      ,[ID] AS [Αρ. Ταυτότητας]
      ,[Passport] AS [Αρ. Διαβατηρίου]
      ,[RefFrom] AS [Εκτοπισμένος από]
        ,SchoolOfOrigin AS [Στοιχεία Εγγραφής - Σχολείο Προέλευσης]
      ,[ReceiptNo] AS [Απ. εκδρομών 1]
      ,[reReceiptNo] AS [Απ. εκδρομών 1 - (Επανεγγραφή)]
      ,[ExcursionReceiptNo] AS [Απ. εκδρομών Τεχνική]
      ,[ExcursionreReceiptNo] AS [Απ. εκδρομών Τεχνική - (Επανεγγραφή)]
  FROM [tblRegistration_Students]
  JOIN tblRegistration_Registration ON [tblRegistration_Students].AM=tblRegistration_Registration.AM
  WHERE SchoolYear='" & StrYears & "' or reSchoolYear='" & StrYears & "'"

        Dim dt As DataTable = RunSqlAccessR(SQLstr, -10, 0)

        ' AllCaps is passed through unchanged, and the normal and all-caps menu items differ only
        ' in this flag.
        ExportExcel.ExportDTtoExcel(dt, AllCaps)
    End Sub
    Private Sub MnuSettings_Export_Normal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSettings_Export_Normal.Click
        ExportToExcel(False)
    End Sub

    Private Sub MnuSettings_Export_AllCaps_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSettings_Export_AllCaps.Click
        ExportToExcel(True)
    End Sub

    ''' <summary>
    ''' One handler serves both export-all menu items, told apart by sender.Name. The Excel item
    ''' asks for confirmation and the CSV item does not.
    ''' </summary>
    Private Sub MnuSettings_ExportAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSettings_ExportAll.Click, mnuSettings_ExportAll_CSV.Click
        Me.Cursor = Cursors.WaitCursor
        'Export all from SQL to Excel (Others) 
        Dim SQLstr As String = "SELECT * FROM tblRegistration_CustomFields"
        Dim dtCustomFields As DataTable = RunSqlAccessR(SQLstr, -10, 0)
        SQLstr = "SELECT * FROM tblRegistration_OtherInfo"
        Dim dtOtherInfo As DataTable = RunSqlAccessR(SQLstr, -10, 0)
        SQLstr = "SELECT * FROM tblRegistration_Registration"
        Dim dtRegistration_Registration As DataTable = RunSqlAccessR(SQLstr, -10, 0)
        SQLstr = "SELECT * FROM tblRegistration_Students"
        Dim dtRegistration_Students As DataTable = RunSqlAccessR(SQLstr, -10, 0)
        ' tbnames in the CSV branch lists the table names in this same order, so the two arrays
        ' line up by index.
        Dim dtArray() As DataTable = New DataTable() {dtCustomFields, dtOtherInfo, dtRegistration_Registration, dtRegistration_Students}

        If sender.Name = "mnuSettings_ExportAll" Then
            ' The warning says the export may take several minutes, and No is the default button,
            ' so pressing Enter cancels.
            If MessageBox.Show("" &
                "Η διαδικασία εξαγωγής πιθανόν να διαρκέσει μερικά λεπτά (>5)." & vbCrLf &
                "Θέλετε να συνεχίσετε με την εξαγωγή;", "Εξαγωγή", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                ExportExcel.ExportDTstoExcel(dtArray, False)
            Else
                MessageBox.Show("Η διαδικασία εξαγωγής ακυρώθηκε.", "Εξαγωγή", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        Else 'DO CSV export
            Dim tbnames() As String = New String() {"tblRegistration_CustomFields", "tblRegistration_OtherInfo", "tblRegistration_Registration", "tblRegistration_Students"}
            ' The names, a double-quote character and a tab are passed with the tables to
            ' ExportExcel.DataTableToCSV.
            ExportExcel.DataTableToCSV(dtArray, tbnames, """", vbTab)
        End If
        ' The wait cursor set at the start is restored after either export and after a cancelled
        ' Excel export.
        Me.Cursor = Cursors.Default
    End Sub

End Class
