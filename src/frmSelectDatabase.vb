Public Class frmSelectDatabase

    ''' <summary>
    ''' frmMain.LookUpDatabase decrypts DataSource, InitialCatalog, UserID and Password with this
    ''' key, so they are stored encrypted with the same one.
    ''' </summary>
    Private Const SettingsKey As String = "ENCRYPTION_KEY_PLACEHOLDER"

    ''' <summary>
    ''' True after the dialog saved connection settings that differ from the stored ones; the
    ''' callers then restart the program so the new database is used.
    ''' </summary>
    Public is_Dirty As Boolean = False

    Private Sub FrmSelectDatabase_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        is_Dirty = False
        txtDataSource.Text = StoredValue(My.Settings.DataSource)
        txtInitialCatalog.Text = StoredValue(My.Settings.InitialCatalog)
        txtUserID.Text = StoredValue(My.Settings.UserID)
        txtPassword.Text = StoredValue(My.Settings.Password)
    End Sub

    ''' <summary>
    ''' Decrypts one stored setting; an empty or unreadable one gives "".
    ''' </summary>
    Private Function StoredValue(encrypted As String) As String
        If String.IsNullOrEmpty(encrypted) Then Return ""
        Dim s As String = Decrypt(encrypted, SettingsKey)
        Return If(s, "")
    End Function

    Private Sub CmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Dim newDataSource As String = Trim(txtDataSource.Text)
        Dim newInitialCatalog As String = Trim(txtInitialCatalog.Text)
        Dim newUserID As String = Trim(txtUserID.Text)

        ' The start-up takes the server's host name from the part before the backslash.
        If InStr(newDataSource, "\") < 2 Then
            MsgBox("Ο διακομιστής πρέπει να δοθεί στη μορφή ΔΙΑΚΟΜΙΣΤΗΣ\ΥΠΟΣΤΑΣΗ (π.χ. 127.0.0.1\SQLEXPRESS,1433).", MsgBoxStyle.Exclamation, "Διακομιστής")
            txtDataSource.Focus()
            Exit Sub
        End If
        If newInitialCatalog = "" Then
            MsgBox("Πληκτρολογήστε το όνομα της βάσης δεδομένων.", MsgBoxStyle.Exclamation, "Βάση Δεδομένων")
            txtInitialCatalog.Focus()
            Exit Sub
        End If

        If newDataSource <> StoredValue(My.Settings.DataSource) Or newInitialCatalog <> StoredValue(My.Settings.InitialCatalog) _
            Or newUserID <> StoredValue(My.Settings.UserID) Or txtPassword.Text <> StoredValue(My.Settings.Password) Then
            My.Settings.DataSource = Encrypt(newDataSource, SettingsKey)
            My.Settings.InitialCatalog = Encrypt(newInitialCatalog, SettingsKey)
            My.Settings.UserID = Encrypt(newUserID, SettingsKey)
            My.Settings.Password = Encrypt(txtPassword.Text, SettingsKey)
            My.Settings.Save()

            DataSource = newDataSource
            InitialCatalog = newInitialCatalog
            UserID = newUserID
            Password = txtPassword.Text
            is_Dirty = True
        End If

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
