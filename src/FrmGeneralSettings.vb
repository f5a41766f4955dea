Imports System.Data.SqlClient

Public Class FrmGeneralSettings

    ''' <summary>
    ''' Each editing control carries in its Tag the Settings column it edits. A NULL column is shown
    ''' with the value that the code reading it falls back to, e.g. a NULL SEW keeps the feature on.
    ''' </summary>
    Private ReadOnly NullDefaults As New Dictionary(Of String, Object) From {
        {"TimeOut", 10},
        {"AM_Length", 4},
        {"SEW", 1},
        {"DelayType", 1},
        {"DelayCount", 45},
        {"DelayMinutes", 80},
        {"DelayTotal", 5},
        {"Sub_ExoBD", "ΕΞΩ Β.Δ."},
        {"CoChangesAllowed", True},
        {"NoOfContiniousTestsDays", 2},
        {"NoOfContiniousTestsDiora", 2},
        {"PrintAM", True},
        {"CardToPrint", 0},
        {"PeopleAllowdToEnterActivities", 0},
        {"PO_GradeChoices_Key", 2},
        {"ExamsStudentSortMode", 0},
        {"NoOfPapersForSup", 15},
        {"DateRangeForCovidTest", 3},
        {"DurationOfRapidTest", 3},
        {"DurationOfVaccination", 360},
        {"DurationOfIllness", 180}}

    ''' <summary>
    ''' MyModule.AutoBackUpDatabase decrypts AutoBackUpPassword with this key, so it is stored
    ''' encrypted with the same one.
    ''' </summary>
    Private Const BackUpPasswordKey As String = "YOUR_DECRYPTION_KEY"

    Private tblSettings As DataTable
    ''' <summary>
    ''' The value of each column as shown at Load. Only columns whose control now differs are
    ''' written, so a NULL the user did not touch stays NULL.
    ''' </summary>
    Private LoadedValues As New Dictionary(Of String, String)

    Private Sub FrmGeneralSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Cursor = Cursors.WaitCursor
        LoadPO_GradeChoices()

        tblSettings = RunSqlAccessR("SELECT * FROM Settings", -10, 0)
        LoadedValues.Clear()
        For Each ctl As Control In SettingControls()
            Dim col As String = CStr(ctl.Tag)
            ' A column the database does not have cannot be edited.
            If Not tblSettings.Columns.Contains(col) Then
                ctl.Enabled = False
                Continue For
            End If
            Dim value As Object = DBNull.Value
            If tblSettings.Rows.Count > 0 Then value = tblSettings.Rows(0)(col)
            If IsDBNull(value) AndAlso NullDefaults.ContainsKey(col) Then value = NullDefaults(col)
            If col = "AutoBackUpPassword" AndAlso Not IsDBNull(value) Then value = Decrypt(CStr(value), BackUpPasswordKey)
            SetControlValue(ctl, value)
            LoadedValues(col) = ValueKey(GetControlValue(ctl))
        Next
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The grade scales of MyModule.PO_GradeChoices, shown as "key - choices".
    ''' </summary>
    Private Sub LoadPO_GradeChoices()
        cbPO_GradeChoices_Key.Items.Clear()
        For Each kvp As KeyValuePair(Of Integer, Dictionary(Of String, String)) In PO_GradeChoices
            Dim choices As String = String.Join(", ", (From c In kvp.Value.Values Where c <> "" Select c).ToArray())
            cbPO_GradeChoices_Key.Items.Add(kvp.Key & " - " & choices)
        Next
    End Sub

    ''' <summary>
    ''' The editing controls of the pages the caller left in TabControl1.
    ''' </summary>
    Private Function SettingControls() As List(Of Control)
        Dim lst As New List(Of Control)
        For Each tp As TabPage In TabControl1.TabPages
            AddSettingControls(tp, lst)
        Next
        Return lst
    End Function

    Private Sub AddSettingControls(parent As Control, lst As List(Of Control))
        For Each ctl As Control In parent.Controls
            If TypeOf ctl.Tag Is String AndAlso CStr(ctl.Tag) <> "" AndAlso
                (TypeOf ctl Is CheckBox OrElse TypeOf ctl Is NumericUpDown OrElse TypeOf ctl Is TextBox OrElse TypeOf ctl Is ComboBox OrElse TypeOf ctl Is DateTimePicker) Then
                lst.Add(ctl)
            End If
            AddSettingControls(ctl, lst)
        Next
    End Sub

    Private Sub SetControlValue(ctl As Control, value As Object)
        If TypeOf ctl Is CheckBox Then
            Dim chk As CheckBox = ctl
            If IsDBNull(value) OrElse IsNothing(value) Then
                chk.Checked = False
            ElseIf TypeOf value Is Boolean Then
                chk.Checked = CBool(value)
            Else
                ' Numeric flags are read as "= 1" by SEW, MulTests and DelayManagement.
                chk.Checked = (Val(value) = 1)
            End If
        ElseIf TypeOf ctl Is NumericUpDown Then
            Dim nud As NumericUpDown = ctl
            Dim n As Decimal = nud.Minimum
            If Not (IsDBNull(value) OrElse IsNothing(value)) Then n = CDec(Val(value))
            If n < nud.Minimum Then n = nud.Minimum
            If n > nud.Maximum Then n = nud.Maximum
            nud.Value = n
        ElseIf TypeOf ctl Is TextBox Then
            ctl.Text = If(IsDBNull(value) OrElse IsNothing(value), "", CStr(value))
        ElseIf TypeOf ctl Is ComboBox Then
            Dim cb As ComboBox = ctl
            cb.SelectedIndex = -1
            If Not (IsDBNull(value) OrElse IsNothing(value)) Then
                For i As Integer = 0 To cb.Items.Count - 1
                    If ItemValue(cb.Items(i)) = CInt(Val(value)) Then
                        cb.SelectedIndex = i
                        Exit For
                    End If
                Next
            End If
        ElseIf TypeOf ctl Is DateTimePicker Then
            Dim dtp As DateTimePicker = ctl
            Dim t As Date = Today.AddHours(8)
            If Not (IsDBNull(value) OrElse IsNothing(value)) AndAlso IsDate(value) Then t = Today.Add(CDate(value).TimeOfDay)
            dtp.Value = t
        End If
    End Sub

    ''' <summary>
    ''' Boolean for check boxes, Integer for numbers and lists (Nothing when no item is chosen),
    ''' String for text boxes and Date for times.
    ''' </summary>
    Private Function GetControlValue(ctl As Control) As Object
        If TypeOf ctl Is CheckBox Then Return CType(ctl, CheckBox).Checked
        If TypeOf ctl Is NumericUpDown Then Return CInt(CType(ctl, NumericUpDown).Value)
        If TypeOf ctl Is TextBox Then Return ctl.Text
        If TypeOf ctl Is ComboBox Then
            Dim cb As ComboBox = ctl
            If cb.SelectedIndex < 0 Then Return Nothing
            Return ItemValue(cb.SelectedItem)
        End If
        If TypeOf ctl Is DateTimePicker Then Return CType(ctl, DateTimePicker).Value
        Return Nothing
    End Function

    ''' <summary>
    ''' List items are written "N - text"; N is the value stored.
    ''' </summary>
    Private Function ItemValue(item As Object) As Integer
        Return CInt(Val(Split(CStr(item), " - ")(0)))
    End Function

    Private Function ValueKey(value As Object) As String
        If IsNothing(value) OrElse IsDBNull(value) Then Return ""
        If TypeOf value Is Date Then Return CDate(value).ToString("HH:mm")
        Return CStr(value)
    End Function

    ''' <summary>
    ''' Converts a control's value to the type of its Settings column: a check box into bit or 1/0,
    ''' a time into datetime or "HH:mm" text.
    ''' </summary>
    Private Function ToDbValue(col As String, value As Object) As Object
        If IsNothing(value) Then Return DBNull.Value
        Dim colType As Type = tblSettings.Columns(col).DataType
        If col = "AutoBackUpPassword" Then Return Encrypt(CStr(value), BackUpPasswordKey)
        If TypeOf value Is Date Then
            Dim t As Date = New Date(1900, 1, 1).Add(CDate(value).TimeOfDay)
            t = New Date(t.Year, t.Month, t.Day, t.Hour, t.Minute, 0)
            If colType Is GetType(String) Then Return t.ToString("HH:mm")
            Return t
        End If
        If colType Is GetType(Object) Then Return value
        Try
            Return Convert.ChangeType(value, colType)
        Catch ex As Exception
            Return value
        End Try
    End Function

    Private Sub CmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Me.Cursor = Cursors.WaitCursor
        Dim changes As New List(Of KeyValuePair(Of String, Object))
        For Each ctl As Control In SettingControls()
            Dim col As String = CStr(ctl.Tag)
            If Not ctl.Enabled OrElse Not LoadedValues.ContainsKey(col) Then Continue For
            Dim value As Object = GetControlValue(ctl)
            If ValueKey(value) <> LoadedValues(col) Then changes.Add(New KeyValuePair(Of String, Object)(col, ToDbValue(col, value)))
        Next

        If changes.Count > 0 Then
            SaveSettings(changes)
            ' The in-memory copy of Settings follows the saved values.
            CopyTableSettings_()
        End If
        Me.Cursor = Cursors.Default
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes the changed columns into the one Settings row, or inserts the row when there is none.
    ''' </summary>
    Private Sub SaveSettings(changes As List(Of KeyValuePair(Of String, Object)))
        Dim con As SqlConnection = Nothing
        Try
            con = New SqlConnection("Data Source=" & DataSource & ";Initial Catalog=" & InitialCatalog & ";User ID=" & UserID & ";Password=" & Password & ";")
            con.Open()
            Dim cmd As New SqlCommand With {.Connection = con}
            Dim SqlString As String
            If tblSettings.Rows.Count = 0 Then
                Dim cols As New List(Of String)
                Dim pars As New List(Of String)
                For i As Integer = 0 To changes.Count - 1
                    cols.Add("[" & changes(i).Key & "]")
                    pars.Add("@p" & i)
                Next
                SqlString = "INSERT INTO Settings (" & String.Join(", ", cols) & ") VALUES (" & String.Join(", ", pars) & ")"
            Else
                Dim sets As New List(Of String)
                For i As Integer = 0 To changes.Count - 1
                    sets.Add("[" & changes(i).Key & "] = @p" & i)
                Next
                SqlString = "UPDATE Settings SET " & String.Join(", ", sets)
                If tblSettings.Columns.Contains("SettingID") AndAlso Not IsDBNull(tblSettings.Rows(0)("SettingID")) Then
                    SqlString &= " WHERE SettingID = @SettingID"
                    cmd.Parameters.AddWithValue("@SettingID", tblSettings.Rows(0)("SettingID"))
                End If
            End If
            For i As Integer = 0 To changes.Count - 1
                cmd.Parameters.AddWithValue("@p" & i, changes(i).Value)
            Next
            cmd.CommandText = SqlString
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox(Err.Description, vbCritical, "Error: " & Err.Number)
            MsgBox("Οι ρυθμίσεις δεν αποθηκεύτηκαν.", vbCritical + vbOKOnly, "Αποθήκευση Ρυθμίσεων")
        Finally
            If con IsNot Nothing Then con.Close()
        End Try
    End Sub

    Private Sub CmdUpdateCovidDates_Click(sender As Object, e As EventArgs) Handles cmdUpdateCovidDates.Click
        If MsgBox("Οι αλλαγές στις διάρκειες πρέπει πρώτα να αποθηκευτούν." & vbNewLine &
                  "Θέλετε να ενημερωθούν τώρα οι ημερομηνίες ισχύος του Safe Pass με βάση τις αποθηκευμένες διάρκειες;",
                  MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Ενημέρωση Safe Pass") = MsgBoxResult.Yes Then
            UpdateCovidDates(False)
        End If
    End Sub

    ''' <summary>
    ''' Moves each student's Safe Pass expiry (COVID_Test.ExpiryDate) forward to the latest of the
    ''' second dose and the last repeat dose plus the vaccination validity, and the last diagnosis
    ''' plus the illness validity, as frmCovid_Test estimates it. An expiry already later (e.g. from
    ''' a test) is kept. Silent shows no message. Returns the number of students updated.
    ''' </summary>
    Public Function UpdateCovidDates(Silent As Boolean) As Integer
        Dim DurationOfVaccination_months As Integer = 12
        Dim DurationOfIllness_months As Integer = 6
        Dim dt As DataTable = RunSqlAccessR("SELECT * FROM Settings", -10, 0)
        If dt.Rows.Count > 0 Then
            If dt.Columns.Contains("DurationOfVaccination") AndAlso Not IsDBNull(dt.Rows(0)("DurationOfVaccination")) Then
                DurationOfVaccination_months = CInt(dt.Rows(0)("DurationOfVaccination") / 30)
            End If
            If dt.Columns.Contains("DurationOfIllness") AndAlso Not IsDBNull(dt.Rows(0)("DurationOfIllness")) Then
                DurationOfIllness_months = CInt(dt.Rows(0)("DurationOfIllness") / 30)
            End If
        End If

        dt = RunSqlAccessR("SELECT StudentAM, ExpiryDate, IsVaccinated2_Date, IsVaccinatedRepeat_Date, HasRecovered_Date FROM COVID_Test", -10, 0)
        Dim updated As Integer = 0
        Dim con As SqlConnection = Nothing
        Try
            For Each r As DataRow In dt.Rows
                Dim estimated As Date = Nothing
                If Not IsDBNull(r("IsVaccinated2_Date")) Then estimated = CDate(r("IsVaccinated2_Date")).AddMonths(DurationOfVaccination_months)
                If Not IsDBNull(r("IsVaccinatedRepeat_Date")) Then
                    Dim d As Date = CDate(r("IsVaccinatedRepeat_Date")).AddMonths(DurationOfVaccination_months)
                    If d > estimated Then estimated = d
                End If
                If Not IsDBNull(r("HasRecovered_Date")) Then
                    Dim d As Date = CDate(r("HasRecovered_Date")).AddMonths(DurationOfIllness_months)
                    If d > estimated Then estimated = d
                End If
                If estimated <= CDate("2019/1/1") Then Continue For
                If Not IsDBNull(r("ExpiryDate")) AndAlso CDate(r("ExpiryDate")).Date >= estimated.Date Then Continue For

                If con Is Nothing Then
                    con = New SqlConnection("Data Source=" & DataSource & ";Initial Catalog=" & InitialCatalog & ";User ID=" & UserID & ";Password=" & Password & ";")
                    con.Open()
                End If
                Dim cmd As New SqlCommand("UPDATE COVID_Test SET ExpiryDate = @ExpiryDate, ct_TeacherName = @TeacherName, ct_RegDate = GETDATE() WHERE StudentAM = @StudentAM", con)
                cmd.Parameters.AddWithValue("@ExpiryDate", estimated.Date)
                cmd.Parameters.AddWithValue("@TeacherName", If(TeacherName, ""))
                cmd.Parameters.AddWithValue("@StudentAM", r("StudentAM"))
                cmd.ExecuteNonQuery()
                updated += 1
            Next
        Catch ex As Exception
            MsgBox(Err.Description, vbCritical, "Error: " & Err.Number)
        Finally
            If con IsNot Nothing Then con.Close()
        End Try

        If Not Silent Then
            MsgBox("Ενημερώθηκαν οι ημερομηνίες ισχύος του Safe Pass για " & updated & " μαθητές.", vbInformation, "Ενημέρωση Safe Pass")
        End If
        Return updated
    End Function

End Class
