' Sets up the student registration form when it loads. It reads flags from the first Settings row
' to show or hide the parent receipt fields, pick the specialisation caption, show consent fields
' and drop tabs. It gives settings and delete access to privilege 0 or to an approved extra duty
' of type 10. It fills the three class combos and up to five custom-field rows, then adds a print
' menu of classes and co-teaching choices. The two click handlers share printTmSynd, prevID and
' _StudentID with Clicked_PrintCard2018 and restore the current student id afterwards. Load
' finishes with LoadAutoComplete and then LoadStudent, once all controls are configured.
Partial Public Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

    Private Sub FrmRegistration_RegisterStudent_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        SetColour()


        DeleteEmptyRows()


        'Parent Receipt Info
        Dim sSQL As String = "SELECT ParentReceipt FROM Settings"
        ' Only the first Settings row is read. A missing row or a NULL value leaves
        ' IncludeParentReceipts False, and a non-null value is converted implicitly to Boolean.
        Dim Settings_SQL As DataTable = RunSqlAccessR(sSQL, -10, 0)
        Dim IncludeParentReceipts As Boolean = False
        If Settings_SQL.Rows.Count > 0 Then
            If Not IsDBNull(Settings_SQL.Rows(0).Item("ParentReceipt")) Then
                If Settings_SQL.Rows(0).Item("ParentReceipt") Then
                    'Yes the school wants to use parent receipts
                    IncludeParentReceipts = True
                End If
            End If
        End If
        ' All twelve receipt labels and text boxes across the three receipt sets follow this one
        ' flag, so they are shown or hidden together.
        lblParentReceiptNo.Visible = IncludeParentReceipts
        txtParentReceiptNo.Visible = IncludeParentReceipts
        lblParentReceiptNo2.Visible = IncludeParentReceipts
        txtParentReceiptNo2.Visible = IncludeParentReceipts
        lblParentReceiptNo3.Visible = IncludeParentReceipts
        txtParentReceiptNo3.Visible = IncludeParentReceipts

        lblParentreReceiptNo.Visible = IncludeParentReceipts
        txtParentreReceiptNo.Visible = IncludeParentReceipts
        lblParentreReceiptNo2.Visible = IncludeParentReceipts
        txtParentreReceiptNo2.Visible = IncludeParentReceipts
        lblParentreReceiptNo3.Visible = IncludeParentReceipts
        txtParentreReceiptNo3.Visible = IncludeParentReceipts
        'Parent Receipt Info


        'Change OMP to Eidikotita
        sSQL = "SELECT OMP FROM Settings"
        Settings_SQL = RunSqlAccessR(sSQL, -10, 0)
        ' Default caption, replaced only when the OMP setting is true. A missing row or a NULL
        ' value keeps this text.
        Dim sText As String = "ΟΜΠ/Κατεύθυνση:"
        If Settings_SQL.Rows.Count > 0 Then
            If Not IsDBNull(Settings_SQL.Rows(0).Item("OMP")) Then
                If Settings_SQL.Rows(0).Item("OMP") Then
                    sText = "Ειδικότητα:"
                End If
            End If
        End If
        Label41.Text = sText
        'Change OMP to Eidikotita


        'Permissions per user
        sSQL = "SELECT * FROM tblExtraDuties WHERE dtApproved = 1 And dtTeacherName='" & Replace(TeacherName, "'", "''") & "';" 'this check is to see if they are MOU
        Dim dtExtra As DataTable = RunSqlAccessR(sSQL, -10, 0)

        ' Privilege 0 gets access without any duty check. Other users get it only when one of
        ' their approved duties has type 10. Switching the combos to DropDown lets the user type
        ' values that are not in the list.
        Dim Priv As Integer = UserPrivilages()
        If dtExtra.Rows.Count > 0 Or Priv = 0 Then
            'Check the extra duties of the teacher
            If Priv = 0 Then
                'Allow the management of the app only to the application administrator
                mnuSettings.Visible = True
                txtOMP.DropDownStyle = ComboBoxStyle.DropDown
                cmbClass.DropDownStyle = ComboBoxStyle.DropDown
                cmbClass2.DropDownStyle = ComboBoxStyle.DropDown
                cmbClass3.DropDownStyle = ComboBoxStyle.DropDown
                ToolStripFile_Delete.Visible = True
            Else
                ' Distinct duty types are read as Integer, so several type 10 rows apply the same
                ' settings only once.
                For Each iRow As Integer In dtExtra.AsEnumerable.Select(Function(dt) dt.Item("dtType")).Distinct
                    If iRow = 10 Or Priv = 0 Then
                        'Allow the management of the app to teachers with extra duty type 10
                        mnuSettings.Visible = True
                        txtOMP.DropDownStyle = ComboBoxStyle.DropDown
                        cmbClass.DropDownStyle = ComboBoxStyle.DropDown
                        cmbClass2.DropDownStyle = ComboBoxStyle.DropDown
                        cmbClass3.DropDownStyle = ComboBoxStyle.DropDown
                        ToolStripFile_Delete.Visible = True
                    End If
                Next
            End If
        End If
        'Permissions per user


        'Add classes in the class combos
        sSQL = "SELECT DISTINCT(Class) FROM tblRegistration_Registration WHERE Class <>'' ORDER BY Class"
        dtExtra = RunSqlAccessR(sSQL, -10, 0)
        If dtExtra.Rows.Count > 0 Then
            Dim GroupBoxName As String = ""
            Dim GroupBox2Name As String = ""
            Dim TabPages As TabPage = Nothing
            ' Each pass maps to one tab and group box. The suffix b is empty for pass 1, so the
            ' combos searched are cmbClass3, cmbClass2 and then cmbClass.
            For a = 3 To 1 Step -1
                Dim b As String = a
                Select Case a
                    Case 1
                        b = ""
                        GroupBoxName = "GroupBox12"
                        GroupBox2Name = "GroupBox13"
                        TabPages = TabControl1.TabPages("TabPage4")
                    Case 2
                        b = a
                        GroupBoxName = "GroupBox16"
                        GroupBox2Name = "GroupBox15"
                        TabPages = TabControl1.TabPages("TabPage5")
                    Case 3
                        b = a
                        GroupBoxName = "GroupBox18"
                        GroupBox2Name = "GroupBox17"
                        TabPages = TabControl1.TabPages("TabPage6")
                End Select

                ' Found by name through the tab page and group box, so those controls must exist
                ' with exactly these names. Controls() returns Nothing for an unknown name.
                Dim cmbClass2 As ComboBox = TabPages.Controls(GroupBoxName).Controls("cmbClass" & b)
                For i = 1 To cmbClass2.Items.Count - 1
                    cmbClass2.Items.Remove(0)
                Next
                ' Appends every distinct non-empty class from the registration table in sorted
                ' order. The same list goes into all three combos.
                For i = 0 To dtExtra.Rows.Count - 1
                    cmbClass2.Items.Add(dtExtra.Rows(i).Item("Class"))
                Next
            Next
        End If
        'Add classes in the class combos

        'Custom fields
        sSQL = "SELECT * FROM tblRegistration_CustomFields WHERE CustomFieldEnabled=1 ORDER BY CustomFieldOrder"
        dtExtra = RunSqlAccessR(sSQL, -10, 0)
        ' With no enabled custom fields, the whole tab is removed instead of showing empty slots.
        If dtExtra.Rows.Count = 0 Then
            TabControl1.TabPages.Remove(TabControl1.TabPages("TabPage10"))
        Else
            ' There are five fixed slots, filled in CustomFieldOrder. With 3 rows, slots 1 to 3
            ' get labels and slots 4 and 5 are hidden. Rows past the fifth are not shown. Each
            ' shown field starts answered No.
            For i As Integer = 1 To 5
                Dim lblName As Label = TabControl1.TabPages("TabPage10").Controls("lblCustomField" & i)
                Dim chkYes As CheckBox = TabControl1.TabPages("TabPage10").Controls("chkCustomField" & i & "_Yes")
                Dim chkNo As CheckBox = TabControl1.TabPages("TabPage10").Controls("chkCustomField" & i & "_No")
                If i <= dtExtra.Rows.Count Then
                    lblName.Text = dtExtra.Rows(i - 1).Item("CustomFieldLongText")
                    chkYes.Checked = False
                    chkNo.Checked = True
                Else
                    lblName.Visible = False
                    chkYes.Visible = False
                    chkNo.Visible = False
                End If
            Next
        End If
        'Custom fields


        'Check if printing should be done
        Dim CheckPrint As Boolean = False
        sSQL = "SELECT PrintNewCard FROM Settings"
        dtExtra = RunSqlAccessR(sSQL, -10, 0)
        If dtExtra.Rows.Count > 0 Then
            If Not IsDBNull(dtExtra.Rows(0).Item("PrintNewCard")) Then
                If dtExtra.Rows(0).Item("PrintNewCard") Then
                    'Yes the school wants to print
                    CheckPrint = True
                End If
            End If
        End If
        'Check if printing should be done

        'Find how the school wants the card to be printed
        sSQL = "SELECT CardToPrint FROM Settings"
        dtExtra = RunSqlAccessR(sSQL, -10, 0)
        ' Stays 0 when the row is missing or the value is NULL. Because 0 is neither 4 nor 7,
        ' TabPage3 is then removed below.
        Dim CardToPrint As Integer = 0
        If dtExtra.Rows.Count > 0 Then
            If Not IsDBNull(dtExtra.Rows(0).Item("CardToPrint")) Then
                CardToPrint = dtExtra.Rows(0).Item("CardToPrint")
            End If
        End If
        'Find how the school wants the card to be printed

        'NEW REQUIREMENTS 2018
        If CardToPrint = 3 Then
            ' These consent questions are shown only when CardToPrint is 3.
            lblLeaveAfter6.Visible = True
            chkLeaveAfter6_Yes.Visible = True
            chkLeaveAfter6_No.Visible = True
            lblPublishPhotos.Visible = True
            chkPublishPhotos_Yes.Visible = True
            chkPublishPhotos_No.Visible = True
            lblOutOfSchoolActivities.Visible = True
            chklblOutOfSchoolActivities_Yes.Visible = True
            chklblOutOfSchoolActivities_No.Visible = True
        End If
        'NEW REQUIREMENTS 2018

        'Remove the greenschool cards
        If CardToPrint <> 4 And CardToPrint <> 7 Then
            ' TabPage3 is kept only when CardToPrint is 4 or 7.
            TabControl1.TabPages.Remove(TabPage3)
        End If
        'Remove the greenschool cards

        'tsmFile_PrintAllRegistration_ClassA
        Dim SchoolYears = From s In Settings_ Select s.Item("SchoolYear")
        ' The first SchoolYear value labels the previous-year print item.
        Dim NewRegYear As String = SchoolYears.ElementAtOrDefault(0)
        mnuFile_PrintAllReg_ClassA_Prev.Text = "Σχ. Χρονιά " & NewRegYear
        ' SchoolYear must have two numeric parts joined by a hyphen. Each part is raised by one
        ' through implicit conversion, so parts 7 and 8 become "8-9" for the current-year item. A
        ' value with no hyphen makes NewYear(1) out of range.
        Dim NewYear() As String = Split(SchoolYears.ElementAtOrDefault(0), "-")
        NewYear(0) = NewYear(0) + 1
        NewYear(1) = NewYear(1) + 1
        NewRegYear = NewYear(0) & "-" & NewYear(1)
        mnuFile_PrintAllReg_ClassA_This.Text = "Σχ. Χρονιά " & NewRegYear
        'tsmFile_PrintAllRegistration_ClassA

        'Print class, tmima, sindiasmos
        Dim tsmPrint As New ToolStripMenuItem("Εκτύπωση μαθητών")
        Dim tsmPrintDept_Class As New ToolStripMenuItem("Εκτύπωση μαθητών Τμήματος")
        Dim tsmPrintDept_Synd As New ToolStripMenuItem("Εκτύπωση μαθητών Συνδιδασκαλίας")

        ' Only students whose AM is no longer than AM_Length and who have a non-empty class are
        ' listed. Each class appears once, sorted.
        Dim GetClasses = From st In Students_ Where st.Item("AM").ToString.Length <= AM_Length And st.Item("Class") <> "" Order By st.Item("Class") Select st.Item("Class") Distinct
        Dim GetSynd = From st In StudentChoices_ Where st.Item("Choice") <> "" Order By st.Item("Choice") Select st.Item("Choice") Distinct
        For Each sTmima As String In GetClasses
            Dim tsm_Tmima As New ToolStripMenuItem(sTmima)
            tsmPrintDept_Class.DropDownItems.Add(tsm_Tmima)
            ' The menu item's own text is what the handler later uses as the print filter.
            AddHandler tsm_Tmima.Click, AddressOf mnuFile_printClassTmSynd_PrintClass_Class_Click
        Next
        For Each sSynd As String In GetSynd
            Dim tsm_Synd As New ToolStripMenuItem(sSynd)
            tsmPrintDept_Synd.DropDownItems.Add(tsm_Synd)
            AddHandler tsm_Synd.Click, AddressOf mnuFile_printClassTmSynd_PrintSynd_Synd_Click
        Next
        tsmPrint.DropDownItems.Add(tsmPrintDept_Class)
        tsmPrint.DropDownItems.Add(tsmPrintDept_Synd)
        mnuFile.DropDownItems.Add(tsmPrint)
        'Print class, tmima, sindiasmos

        LoadAutoComplete()

        ' Runs after every control above is shown, hidden or filled.
        LoadStudent()

    End Sub
    ''' <summary>
    ''' Saves _StudentID, sets printTmSynd to the clicked class and prevID to -1, then prints.
    ''' Afterwards it restores the saved id and empties printTmSynd, so the form returns to the
    ''' student it showed before the click.
    ''' </summary>
    Private Sub mnuFile_printClassTmSynd_PrintClass_Class_Click(sender As Object, e As EventArgs)

        Dim tsm As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim sText As String = tsm.Text
        Dim studendid As Integer = _StudentID

        printTmSynd = sText
        prevID = -1
        Clicked_PrintCard2018(1)

        _StudentID = studendid
        printTmSynd = ""

    End Sub

    ''' <summary>
    ''' Sets the same shared state as the class handler. Clicked_PrintCard2018 therefore gets
    ''' identical inputs whether the text names a class or a co-teaching choice.
    ''' </summary>
    Private Sub mnuFile_printClassTmSynd_PrintSynd_Synd_Click(sender As Object, e As EventArgs)

        Dim tsm As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim sText As String = tsm.Text

        Dim studendid As Integer = _StudentID

        printTmSynd = sText
        prevID = -1
        Clicked_PrintCard2018(1)

        _StudentID = studendid
        printTmSynd = ""

    End Sub

End Class
