' Lists the SMS providers stored in tblSMS and lets the user add providers that are not stored
' yet. On load, the combo is filled with every stored name and the row that is both enabled and
' default is preselected. Adding instead fills the combo with names from SendSMS.SMS_Providers
' that are absent from the table. Both paths clear the combo first, so it holds only one of these
' lists at a time.
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports System.Windows.Forms
Partial Public Class frmSMSsettings
    Inherits System.Windows.Forms.Form

    Private Sub frmSMSsettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' load settings
        Me.Cursor = Cursors.WaitCursor
        ' clear previous values
        cbSMSPROVIDER.Items.Clear()
        cbSMSPROVIDER.Enabled = True
        Dim sqlsmsp As String = "SELECT smsProviderName FROM tblSMS"
        Dim dt As DataTable = RunSqlAccessR(sqlsmsp, -10, 0)
        For Each R As DataRow In dt.Rows
            ' Every stored name is added, including providers that are disabled.
            cbSMSPROVIDER.Items.Add(R("smsProviderName"))
        Next

        sqlsmsp = "SELECT smsProviderID, smsProviderName, smsUserName, smsPassword, smsSecretKey, smsProviderDefault, smsProviderEnabled FROM tblSMS WHERE smsProviderEnabled=1 AND smsProviderDefault=1"
        dt = RunSqlAccessR(sqlsmsp, -10, 0)
        ' If several rows are enabled defaults, only the first is shown; if none is, edit and
        ' delete stay disabled.
        If dt.Rows.Count > 0 Then
            cbSMSPROVIDER.Text = dt.Rows(0)("smsProviderName")
        Else
            cmdEditProvider.Enabled = False
            cmdDeleteProvider.Enabled = False
        End If

        ' Called directly with Nothing arguments so dependent controls are refreshed once loading
        ' is done.
        gbCytaSettings_EnabledChanged(Nothing, Nothing)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub cmdAddProvider_Click(sender As Object, e As EventArgs) Handles cmdAddProvider.Click
        ' Add a new SMS Provider in the tables - get the available Messaging Providers
        ' clear previous values
        cbSMSPROVIDER.Items.Clear()
        cbSMSPROVIDER.Enabled = True

        Dim sqlsmsp As String = "SELECT smsProviderName FROM tblSMS"
        Dim dt As DataTable = RunSqlAccessR(sqlsmsp, -10, 0)

        For Each sprov As String In SendSMS.SMS_Providers
            Dim found As Boolean = False
            ' Linear scan; for example, 5 known providers against 3 stored rows take at most 15
            ' comparisons.
            For Each row As DataRow In dt.Rows
                If row("smsProviderName") = sprov Then
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                cbSMSPROVIDER.Items.Add(sprov)
            End If
        Next

        ' Setting SelectedIndex raises the change handler itself, and when every provider is
        ' already stored the handler is called by hand so the form still reacts.
        If cbSMSPROVIDER.Items.Count > 0 Then
            cbSMSPROVIDER.SelectedIndex = 0
        Else
            cbSMSPROVIDER_SelectedIndexChanged(Nothing, Nothing)
        End If
    End Sub

    Private Sub lnkCompany_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkgtdigital.LinkClicked, lnkWebSMS.LinkClicked, lnksendmesms.LinkClicked, lnkCytaAPI.LinkClicked, lnkMicroSat.LinkClicked, lnkeasysmscy.LinkClicked
        ' Starts the text shown on whichever link label was clicked, so each label's text must be
        ' the target itself.
        Process.Start(sender.Text)
    End Sub
End Class
