' Manages a database-backed testing mode for the registration form, plus two pieces of form
' behaviour: prefilling parent address fields and printing a new card. A testing session is
' recognised only by whether any of four tables with a _Testing suffix exists. TestingEnabled runs
' that check to set the Settings menu items. EndTesting uses the same check per table: it empties
' each live table, reseeds its identity, copies the _Testing rows back in and drops the _Testing
' table. PrintNewCard sets up an A4 portrait document and either prints or previews it, resetting
' the form-level PageNo and LastRec values before each rendering.
Partial Public Class frmRegistration_RegisterStudent
    Inherits System.Windows.Forms.Form

#Region "Global Declarations"

#End Region

    ''' <summary>
    ''' Restores four live tables from their _Testing copies in a fixed order: OtherInfo,
    ''' Registration, Students, CustomFields. Each table is handled on its own, so a missing
    ''' _Testing table skips only that table. Within a block the order matters: the copy must exist
    ''' before the live table is emptied, and the _Testing table is dropped only after its rows have
    ''' been inserted.
    ''' </summary>
    Sub EndTesting()
        Dim sSQL As String
        ' Queries sys.objects for a user table (type U) with this name, so any returned row means
        ' the saved copy exists.
        sSQL = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[tblRegistration_OtherInfo_Testing]') AND TYPE IN (N'U')"
        If RunSqlAccessR(sSQL, -10, 0).Rows.Count > 0 Then

            ' Every live row is removed, so anything written while testing is discarded rather
            ' than merged with the saved rows.
            sSQL = "DELETE FROM tblRegistration_OtherInfo"
            RunSqlAccessR(sSQL, -10, 0)
            ' Reseeding to 0 after the DELETE makes the identity numbering restart for the
            ' re-inserted rows. With an increment of 1 on a table that has held rows, the first
            ' copied row gets 1.
            sSQL = "DBCC CHECKIDENT(tblRegistration_OtherInfo, RESEED, 0);"
            RunSqlAccessR(sSQL, -10, 0)
            ' The column list is explicit and the same on both sides, so columns not named here
            ' are not copied. They are filled by the table itself, e.g. an identity, instead of
            ' taking their values from the _Testing table.
            sSQL = "INSERT INTO tblRegistration_OtherInfo ([AM]
           ,[BrotherName]
           ,[YearOfBirth]
           ,[Occupation]
           ,[Lesson]
           ,[Purpose]
           ,[RoomMateName]
           ,[Guardian]
           ,[ChildKeeper]
           ,[ContactPerson]
           ,[ContactNumber]
           ,[ContactRelationship]
           ,[StudentHealthProblems]
           ,[StudentHealthProblems_Contact]
           ,[PublicHelp_Any]
           ,[PublicHelp_EEE]
           ,[Facilities]
           ,[OtherProblems]
           ,[StudentNativeLanguage]
           ,[CustomFieldCode]
           ,[CustomFieldAns]
           ,[Psycho]
           ,[Help_SocialServices]
           ,[LeaveAfter6]
           ,[PublishPhotos]
           ,[OutOfSchoolActivities]) SELECT [AM]
           ,[BrotherName]
           ,[YearOfBirth]
           ,[Occupation]
           ,[Lesson]
           ,[Purpose]
           ,[RoomMateName]
           ,[Guardian]
           ,[ChildKeeper]
           ,[ContactPerson]
           ,[ContactNumber]
           ,[ContactRelationship]
           ,[StudentHealthProblems]
           ,[StudentHealthProblems_Contact]
           ,[PublicHelp_Any]
           ,[PublicHelp_EEE]
           ,[Facilities]
           ,[OtherProblems]
           ,[StudentNativeLanguage]
           ,[CustomFieldCode]
           ,[CustomFieldAns]
           ,[Psycho]
           ,[Help_SocialServices]
           ,[LeaveAfter6]
           ,[PublishPhotos]
           ,[OutOfSchoolActivities] FROM tblRegistration_OtherInfo_Testing"
            RunSqlAccessR(sSQL, -10, 0)

            ' The IF OBJECT_ID guard makes the drop a no-op if the table has already gone, so
            ' repeating the statement does not raise a missing-object error.
            sSQL = "IF OBJECT_ID('tblRegistration_OtherInfo_Testing', 'U') IS NOT NULL DROP TABLE tblRegistration_OtherInfo_Testing; "
            RunSqlAccessR(sSQL, -10, 0)
        End If
        ' Same existence check, empty, reseed, copy back and drop sequence as above, applied to
        ' the registration records.
        sSQL = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[tblRegistration_Registration_Testing]') AND TYPE IN (N'U')"
        If RunSqlAccessR(sSQL, -10, 0).Rows.Count > 0 Then
            sSQL = "DELETE FROM tblRegistration_Registration"
            RunSqlAccessR(sSQL, -10, 0)
            sSQL = "DBCC CHECKIDENT(tblRegistration_Registration, RESEED, 0);"
            RunSqlAccessR(sSQL, -10, 0)
            ' Columns are again listed explicitly. The copied set must match between the INSERT
            ' list and the SELECT list, so a column added to one list must be added to the other
            ' in the same position.
            sSQL = "INSERT INTO tblRegistration_Registration ([AM]
           ,[Class]
           ,[Segment]
           ,[SchoolYear]
           ,[RegistrationNumber]
           ,[SchoolOfOrigin]
           ,[Promoted]
           ,[TransferSubjects]
           ,[Comments]
           ,[ReceiptNo]
           ,[RegDate]
           ,[Registrant]
           ,[reSchoolYear]
           ,[reSegment]
           ,[reRegDate]
           ,[reRegistrant]
           ,[reReceiptNo]
           ,[ExcursionReceiptNo]
           ,[ExcursionreReceiptNo]
           ,[OMP]
           ,[FinalGrade]
           ,[Katetaxthi]
           ,[Stasimos]
           ,reOMP) SELECT [AM]
           ,[Class]
           ,[Segment]
           ,[SchoolYear]
           ,[RegistrationNumber]
           ,[SchoolOfOrigin]
           ,[Promoted]
           ,[TransferSubjects]
           ,[Comments]
           ,[ReceiptNo]
           ,[RegDate]
           ,[Registrant]
           ,[reSchoolYear]
           ,[reSegment]
           ,[reRegDate]
           ,[reRegistrant]
           ,[reReceiptNo]
           ,[ExcursionReceiptNo]
           ,[ExcursionreReceiptNo]
           ,[OMP]
           ,[FinalGrade]
           ,[Katetaxthi]
           ,[Stasimos]
           ,reOMP FROM tblRegistration_Registration_Testing"
            RunSqlAccessR(sSQL, -10, 0)
            sSQL = "IF OBJECT_ID('tblRegistration_Registration_Testing', 'U') IS NOT NULL DROP TABLE tblRegistration_Registration_Testing; "
            RunSqlAccessR(sSQL, -10, 0)
        End If
        ' Same restore sequence for the student master table, which has the longest column list.
        ' Keep both lists in identical order when editing.
        sSQL = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[tblRegistration_Students_Testing]') AND TYPE IN (N'U')"
        If RunSqlAccessR(sSQL, -10, 0).Rows.Count > 0 Then
            sSQL = "DELETE FROM tblRegistration_Students"
            RunSqlAccessR(sSQL, -10, 0)
            sSQL = "DBCC CHECKIDENT(tblRegistration_Students, RESEED, 0);"
            RunSqlAccessR(sSQL, -10, 0)
            sSQL = "INSERT INTO tblRegistration_Students ([AM]
           ,[ID]
           ,[Sex]
           ,[LastName]
           ,[FirstName]
           ,[FatherName]
           ,[MotherName]
           ,[BirthPlace]
           ,[DateOfBirth]
           ,[Citizenship]
           ,[ReligiousStatus]
           ,[Refugee]
           ,[RefFrom]
           ,[RefID]
           ,[StMobNo]
           ,[stEmail]
           ,[Nationality]
           ,[OMP]
           ,[HomeAddress]
           ,[PostalCode]
           ,[TownVillage]
           ,[HomeLandLine]
           ,[F_Profession]
           ,[F_Education]
           ,[F_Origin]
           ,[F_WorkAddress]
           ,[F_WorkPhone]
           ,[F_Email]
           ,[F_MobPhone]
           ,[M_Profession]
           ,[M_Education]
           ,[M_Origin]
           ,[M_WorkAddress]
           ,[M_WorkPhone]
           ,[M_Email]
           ,[M_MobPhone]
           ,[NoOfChildren]
           ,[NoOfMarriedChildren]
           ,[DefaultTel]
           ,[StudentWorks]
           ,[StudentWorkInfo]
           ,[PrivateLessons]
           ,[HasHisOwnRoom]
           ,[Exclude]
           ,[FatherLastName]
           ,[MotherLastName]
           ,[Passport]
           ,[GuardianName]
           ,[GuardianLastName]
           ,[LargeFamily]
           ,[OriginatingSchool]
           ,[ArrivalYear]
           ,[StayPermitNumber]
           ,[LastNameRoman]
           ,[FirstNameRoman]
           ,[FatherCommunicationLanguage]
           ,[MotherCommunicationLanguage]
           ,[FatherRefugee]
           ,[MotherRefugee]
           ,[FatherHomeAddress]
           ,[FatherTownVillage]
           ,[FatherPostalCode]
           ,[FatherHomePhone]
           ,[MotherHomeAddress]
           ,[MotherTownVillage]
           ,[MotherPostalCode]
           ,[MotherHomePhone]
           ,[FatherLivingStatus]
           ,[MotherLivingStatus]
           ,[GuardianProperty]
           ,[GuardianPhoneNumber]
           ,[ARC]
           ,[PoliticalRefugeeNo]
           ,[FatherRefugee_From]
           ,[MotherRefugee_From]
           ,[DefaultEmail]
           ,[F_Origin_Town]
           ,[M_Origin_Town]
           ,[FatherRefugee_ID]
           ,[MotherRefugee_ID]) SELECT [AM]
           ,[ID]
           ,[Sex]
           ,[LastName]
           ,[FirstName]
           ,[FatherName]
           ,[MotherName]
           ,[BirthPlace]
           ,[DateOfBirth]
           ,[Citizenship]
           ,[ReligiousStatus]
           ,[Refugee]
           ,[RefFrom]
           ,[RefID]
           ,[StMobNo]
           ,[stEmail]
           ,[Nationality]
           ,[OMP]
           ,[HomeAddress]
           ,[PostalCode]
           ,[TownVillage]
           ,[HomeLandLine]
           ,[F_Profession]
           ,[F_Education]
           ,[F_Origin]
           ,[F_WorkAddress]
           ,[F_WorkPhone]
           ,[F_Email]
           ,[F_MobPhone]
           ,[M_Profession]
           ,[M_Education]
           ,[M_Origin]
           ,[M_WorkAddress]
           ,[M_WorkPhone]
           ,[M_Email]
           ,[M_MobPhone]
           ,[NoOfChildren]
           ,[NoOfMarriedChildren]
           ,[DefaultTel]
           ,[StudentWorks]
           ,[StudentWorkInfo]
           ,[PrivateLessons]
           ,[HasHisOwnRoom]
           ,[Exclude]
           ,[FatherLastName]
           ,[MotherLastName]
           ,[Passport]
           ,[GuardianName]
           ,[GuardianLastName]
           ,[LargeFamily]
           ,[OriginatingSchool]
           ,[ArrivalYear]
           ,[StayPermitNumber]
           ,[LastNameRoman]
           ,[FirstNameRoman]
           ,[FatherCommunicationLanguage]
           ,[MotherCommunicationLanguage]
           ,[FatherRefugee]
           ,[MotherRefugee]
           ,[FatherHomeAddress]
           ,[FatherTownVillage]
           ,[FatherPostalCode]
           ,[FatherHomePhone]
           ,[MotherHomeAddress]
           ,[MotherTownVillage]
           ,[MotherPostalCode]
           ,[MotherHomePhone]
           ,[FatherLivingStatus]
           ,[MotherLivingStatus]
           ,[GuardianProperty]
           ,[GuardianPhoneNumber]
           ,[ARC]
           ,[PoliticalRefugeeNo]
           ,[FatherRefugee_From]
           ,[MotherRefugee_From]
           ,[DefaultEmail]
           ,[F_Origin_Town]
           ,[M_Origin_Town]
           ,[FatherRefugee_ID]
           ,[MotherRefugee_ID] FROM tblRegistration_Students_Testing"
            RunSqlAccessR(sSQL, -10, 0)
            sSQL = "IF OBJECT_ID('tblRegistration_Students_Testing', 'U') IS NOT NULL DROP TABLE tblRegistration_Students_Testing; "
            RunSqlAccessR(sSQL, -10, 0)
        End If
        ' Same restore sequence for the custom field definitions. These are restored last, after
        ' the OtherInfo rows that carry CustomFieldCode values.
        sSQL = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[tblRegistration_CustomFields_Testing]') AND TYPE IN (N'U')"
        If RunSqlAccessR(sSQL, -10, 0).Rows.Count > 0 Then
            sSQL = "DELETE FROM tblRegistration_CustomFields"
            RunSqlAccessR(sSQL, -10, 0)
            sSQL = "DBCC CHECKIDENT(tblRegistration_CustomFields, RESEED, 0);"
            RunSqlAccessR(sSQL, -10, 0)
            sSQL = "INSERT INTO tblRegistration_CustomFields ([CustomFieldCode]
           ,[CustomFieldLongText]
           ,[CustomFieldOrder]
           ,[CustomFieldType]
           ,[CustomFieldEnabled]) SELECT [CustomFieldCode]
           ,[CustomFieldLongText]
           ,[CustomFieldOrder]
           ,[CustomFieldType]
           ,[CustomFieldEnabled] FROM tblRegistration_CustomFields_Testing"
            RunSqlAccessR(sSQL, -10, 0)
            sSQL = "IF OBJECT_ID('tblRegistration_CustomFields_Testing', 'U') IS NOT NULL DROP TABLE tblRegistration_CustomFields_Testing; "
            RunSqlAccessR(sSQL, -10, 0)
        End If
    End Sub

    ''' <summary>
    ''' Re-checks the database each time the Settings menu is clicked, so only one of Start and End
    ''' testing is enabled. Start is enabled when no _Testing table exists and End is enabled when
    ''' at least one exists.
    ''' </summary>
    Private Sub MnuSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSettings.Click
        If TestingEnabled() Then
            mnuSettings_StartTesting.Enabled = False
            mnuSettings_EndTesting.Enabled = True
        Else
            mnuSettings_StartTesting.Enabled = True
            mnuSettings_EndTesting.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Returns True if any of the four _Testing tables exists. A partially restored state, with
    ''' some copies already dropped, still counts as testing being on.
    ''' </summary>
    Function TestingEnabled()
        Dim sSQL As String
        Dim bisEnabled As Boolean = False
        sSQL = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[tblRegistration_OtherInfo_Testing]') AND TYPE IN (N'U')"
        ' Once one table has been found, the later checks are skipped, so at most four queries run
        ' and often fewer.
        If bisEnabled = False Then
            bisEnabled = (RunSqlAccessR(sSQL, -10, 0).Rows.Count() > 0)
        End If
        sSQL = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[tblRegistration_Registration_Testing]') AND TYPE IN (N'U')"
        If bisEnabled = False Then
            bisEnabled = (RunSqlAccessR(sSQL, -10, 0).Rows.Count() > 0)
        End If
        sSQL = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[tblRegistration_Students_Testing]') AND TYPE IN (N'U')"
        If bisEnabled = False Then
            bisEnabled = (RunSqlAccessR(sSQL, -10, 0).Rows.Count() > 0)
        End If
        sSQL = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[tblRegistration_CustomFields_Testing]') AND TYPE IN (N'U')"
        If bisEnabled = False Then
            bisEnabled = (RunSqlAccessR(sSQL, -10, 0).Rows.Count() > 0)
        End If
        Return bisEnabled
    End Function

    ''' <summary>
    ''' Prefills an empty parent address or phone box from the family's home fields when it gets
    ''' focus. This happens only while that parent's living status is blank or equals the fixed
    ''' status text in the conditions below.
    ''' </summary>
    Private Sub TxtParensAddress_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFatherHomeAddress.GotFocus, txtMotherHomeAddress.GotFocus, txtFatherTownVillage.GotFocus, txtMotherTownVillage.GotFocus, txtMotherPostalCode.GotFocus, txtFatherpostalCode.GotFocus, txtFatherHomePhone.GotFocus, txtMotherHomePhone.GotFocus
        Dim txt As TextBox
        ' The focused control is found again by name on TabPage7. sender is late-bound to read its
        ' Name. The lookup relies on the control sitting directly in GroupBox7 or, failing that,
        ' GroupBox8.
        txt = TabControl1.TabPages("TabPage7").Controls("GroupBox7").Controls.Item(sender.Name)
        If IsNothing(txt) Then
            txt = TabControl1.TabPages("TabPage7").Controls("GroupBox8").Controls.Item(sender.Name)
        End If
        ' The field must still be empty, so typed values are never overwritten. The Contains check
        ' and the Select Case names are case-sensitive, which is why txtFatherpostalCode is
        ' spelled exactly as the control is named.
        If txt.Text = "" And txt.Name.Contains("Father") And (cbFatherLivingStatus.Text = "Μένει με την οικογένεια" Or cbFatherLivingStatus.Text = "") Then
            Select Case txt.Name
                Case "txtFatherHomeAddress"
                    txt.Text = txtHomeAddress.Text
                Case "txtFatherHomePhone"
                    ' Phone and postal code are copied only while the father's address still
                    ' equals the home address. For example, home address "X" with father address
                    ' "X" fills the home landline, but father address "Y" leaves the phone empty.
                    If txtFatherHomeAddress.Text = txtHomeAddress.Text Then txt.Text = txtHomeLandLine.Text
                Case "txtFatherpostalCode"
                    If txtFatherHomeAddress.Text = txtHomeAddress.Text Then txt.Text = txtPostCode.Text
                Case "txtFatherTownVillage"
                    ' Town is chained from the postal code instead of the address, so it is copied
                    ' only if the father's postal code matches the home postal code.
                    If txtFatherpostalCode.Text = txtPostCode.Text Then txt.Text = txtTownVillage.Text
            End Select
        End If
        ' Mirror of the father block for the mother's fields. It runs separately, and a name
        ' contains only one of Father and Mother, so at most one block changes the box.
        If txt.Text = "" And txt.Name.Contains("Mother") And (cbMotherLivingStatus.Text = "Μένει με την οικογένεια" Or cbMotherLivingStatus.Text = "") Then
            Select Case txt.Name
                Case "txtMotherHomeAddress"
                    txt.Text = txtHomeAddress.Text
                Case "txtMotherHomePhone"
                    If txtMotherHomeAddress.Text = txtHomeAddress.Text Then txt.Text = txtHomeLandLine.Text
                Case "txtMotherPostalCode"
                    If txtMotherHomeAddress.Text = txtHomeAddress.Text Then txt.Text = txtPostCode.Text
                Case "txtMotherTownVillage"
                    If txtMotherPostalCode.Text = txtPostCode.Text Then txt.Text = txtTownVillage.Text
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Prints or previews a new card starting from PageToPrint. PageNo and LastRec are form-level
    ''' values set here before the document exists.
    ''' </summary>
    Sub PrintNewCard(ByVal PageToPrint As Integer)
        PageNo = PageToPrint
        LastRec = 0
        Dim doc As Printing.PrintDocument = New Printing.PrintDocument()
        AddHandler doc.PrintPage, AddressOf PrintDocument2_New_PrintPage
        ' Also reset at the start of each rendering, so printing from the preview starts again at
        ' the requested page.
        AddHandler doc.BeginPrint, Sub(s, ev)
                                       PageNo = PageToPrint
                                       LastRec = 0
                                   End Sub
        Dim dialog As New PrintDialog()

        ' Portrait orientation, then the first A4 entry in the printer's list is chosen. If the
        ' printer lists no A4 size, the default paper size is kept. Vertical duplex is requested
        ' only when the printer reports it can print on both sides.
        doc.DefaultPageSettings.Landscape = False
        For i As Integer = 0 To doc.DefaultPageSettings.PrinterSettings.PaperSizes.Count() - 1
            If doc.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = Printing.PaperKind.A4 Then
                doc.DefaultPageSettings.PaperSize = doc.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                If doc.DefaultPageSettings.PrinterSettings.CanDuplex Then
                    doc.DefaultPageSettings.PrinterSettings.Duplex = Printing.Duplex.Vertical
                End If
                Exit For
            End If
        Next
        ' Margins are in hundredths of an inch, so 50 gives half an inch on every side.
        doc.DefaultPageSettings.Margins.Left = 50
        doc.DefaultPageSettings.Margins.Right = 50
        doc.DefaultPageSettings.Margins.Top = 50
        doc.DefaultPageSettings.Margins.Bottom = 50

        ' Binding the document lets the dialog change the document's printer settings directly,
        ' including which printer is used.
        dialog.Document = doc
        Dim diacolor As DialogResult = dialog.ShowDialog()

        If diacolor = DialogResult.OK Then
            ' The A4 and duplex search is repeated because the user may have picked a different
            ' printer in the dialog. Its paper list and duplex ability can differ from the one
            ' chosen before.
            For i As Integer = 0 To doc.DefaultPageSettings.PrinterSettings.PaperSizes.Count() - 1
                If doc.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = Printing.PaperKind.A4 Then
                    doc.DefaultPageSettings.PaperSize = doc.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                    If doc.DefaultPageSettings.PrinterSettings.CanDuplex Then
                        doc.DefaultPageSettings.PrinterSettings.Duplex = Printing.Duplex.Vertical
                    End If
                    Exit For
                End If
            Next

            ' Printing raises BeginPrint first, which resets PageNo and LastRec, and then
            ' PrintPage for each page.
            doc.Print()
        Else
            ' Any result other than OK, such as Cancel, opens a preview of the same document
            ' instead of doing nothing. Closing the preview disposes the preview, the document and
            ' the dialog.
            Dim ppd As System.Windows.Forms.PrintPreviewDialog = New System.Windows.Forms.PrintPreviewDialog()
            ppd.Document = doc
            ppd.ShowDialog()
            ppd.Dispose()
            doc.Dispose()
            dialog.Dispose()
        End If
    End Sub

End Class
