' Sets up the SMS form and turns its contact tree into a list of phone numbers. Label helpers can
' be called from any thread and write provider credit text on the UI thread. On load, privileges
' or approved extra duties decide whether the provider combo is usable, providers are listed, and
' the tree is built from dotted ItemNumber values. Checking a node checks its whole subtree;
' checked leaves then map through SendSMS.GetTelephone to distinct numbers, plus extra numbers
' typed into a semicolon-separated box.
Imports System.ComponentModel
Partial Public Class frmSMS
    Inherits System.Windows.Forms.Form

    Private Sub UpdatelblMicroSatCredits(text As [String])
        ' Off the UI thread, the same method is re-entered through Invoke, so the label is only
        ' ever set on the thread that owns it.
        If InvokeRequired Then
            Invoke(New Action(Of String)(AddressOf UpdatelblMicroSatCredits), New Object() {text})
        Else
            lblMicroSatCredits.Text = text
        End If
    End Sub
    Private Sub Updatelbleasysmsbalance(text As [String])
        If InvokeRequired Then
            Invoke(New Action(Of String)(AddressOf Updatelbleasysmsbalance), New Object() {text})
        Else
            lbleasysmsbalance.Text = text
        End If
    End Sub

    Private Sub UpdatelblgtdigitalCredits(text As [String])
        If InvokeRequired Then
            Invoke(New Action(Of String)(AddressOf UpdatelblgtdigitalCredits), New Object() {text})
        Else
            lblgtdigitalCredits.Text = text
            ' Keeps Label30 directly to the right of the credit label, whose width changes with
            ' its text.
            Label30.Left = lblgtdigitalCredits.Left + lblgtdigitalCredits.Width
        End If
    End Sub
    Private Sub UpdatelblWebSMSCredits(text As [String])
        If InvokeRequired Then
            Invoke(New Action(Of String)(AddressOf UpdatelblWebSMSCredits), New Object() {text})
        Else
            lblWebSMSCredits.Text = text
            ' Label26 follows the right edge of lblWebSMSCredits in the same way.
            Label26.Left = lblWebSMSCredits.Left + lblWebSMSCredits.Width
        End If
    End Sub

    Private Sub UpdatelblsendmesmsCredits(text As [String])
        If InvokeRequired Then
            Invoke(New Action(Of String)(AddressOf UpdatelblsendmesmsCredits), New Object() {text})
        Else
            lblsendmesmsCredits.Text = text
        End If
    End Sub

    Private Sub FrmSMS_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        CopyTableStudentTelephones_()
        ' A privilege value of 0 shows the settings menu. Any other user gets the provider combo
        ' enabled only if one of their approved extra duties has type 1 or 7. With no such rows,
        ' the combo's Enabled state is left unchanged.
        If UserPrivilages() = 0 Then
            ToolStripMenuItem_Settings.Visible = True
        Else
            Dim sSql As String = "SELECT * FROM tblExtraDuties WHERE dtApproved = 1 And dtTeacherName='" & Replace(TeacherName, "'", "''") & "';"
            Dim dt As DataTable = RunSqlAccessR(sSql, -10, 0)
            If dt.Rows.Count > 0 Then
                Dim query = (From p In dt Select p("dtType")).Distinct
                cbSMSPROVIDER.Enabled = False
                For Each res As Integer In query
                    If res = 7 Or res = 1 Then
                        cbSMSPROVIDER.Enabled = True
                    End If
                Next
            End If
        End If
        LoadStartScreen()

        ' The tree is built only once. If the form already has nodes, only the totals are
        ' recalculated, so existing checks are kept.
        If tvContacts.Nodes.Count = 0 Then
            TreeViewFill()
        Else
            CalculateTotalAndSingleRecepients()
            CalculateSMSTotals()
        End If

    End Sub
    Sub TreeViewFill()

        tvContacts.BeginUpdate()
        tvContacts.Nodes.Clear()

        Dim sSql As String
        sSql = "SELECT SMSGroupID, ItemNumber, ItemText, Arguments FROM tblSMSGroups"
        Dim dt As DataTable = RunSqlAccessR(sSql, -10, 0)

        sSql = "SELECT userPMP, FullName, userSpecialty, userPrivilages, TeMobile FROM tblUsers JOIN Teachers on userPMP=PMP WHERE TeMobile<>'' ORDER BY FullName"
        Dim dt2 As DataTable = RunSqlAccessR(sSql, -10, 0)

        sSql = "SELECT AM, StMobNo, F_MobPhone, M_MobPhone, DefaultTel FROM tblRegistration_Students"
        Dim dt3 As DataTable = RunSqlAccessR(sSql, -10, 0)

        Dim currentLevel As Integer = 1
        Dim currentNode As TreeNode = Nothing

        ' Rows are used in table order, and each group row must come before its children. The
        ' first row must therefore be a group, or currentNode is still Nothing when it is needed.
        For Each row As DataRow In dt.Rows 'Each row we will add row(1),row(2)...
            Dim s As String = CType(row.Item("ItemNumber"), String)
            Dim iTel As Integer = 0
            Dim Completed As Boolean = False
            Do While Completed = False
                ' The dot count gives the depth. For example, "3.2.1." has three dots, so iTel =
                ' 3.
                Dim i As Integer = InStr(s, ".") '1=Groups/2=Subgroups/3=Parents/4=students
                If i <> 0 Then
                    s = Mid(s, i + 1, Len(s))
                    iTel += 1
                Else
                    Completed = True
                End If
            Loop
            ' Climbs with Parent until the tracked level equals the row's depth. This happens when
            ' a row is shallower than the node that was last added.
            If currentLevel > iTel Then
                Do While currentLevel > iTel
                    currentNode = currentNode.Parent
                    currentLevel -= 1
                Loop
            End If
            ' Descends through each last child, so a deeper row hangs under the node that was
            ' added most recently.
            If currentLevel < iTel - 1 Then
                Do While currentLevel < iTel - 1
                    currentNode = currentNode.Nodes(currentNode.Nodes.Count - 1)
                    currentLevel += 1
                Loop
            End If
            If iTel = 1 Then ' New Group we will add some tree nodes in one group
                tvContacts.Nodes.Add(row.Item("ItemText"))

                If row("ItemText") = "Μόνιμοι Παραλήπτες" Then
                    'do nothing

                End If

                currentNode = tvContacts.Nodes(tvContacts.Nodes.Count - 1)
                currentLevel = 1
            Else
                ' This is a sibling row. It is added under the parent and the level drops by one,
                ' so the next deeper row descends into this new node. For example, rows at depths
                ' 2, 2, 3 put the depth-3 node under the second depth-2 node.
                If currentLevel = iTel Then
                    currentNode.Parent.Nodes.Add(row.Item("ItemText"))
                    currentNode = currentNode.Parent
                    currentLevel -= 1
                Else
                    currentNode.Nodes.Add(row.Item("ItemText"))
                    currentNode = currentNode.Nodes(currentNode.Nodes.Count - 1)
                    currentLevel += 1
                End If
            End If
        Next
        tvContacts.EndUpdate()
        If tvContacts.Nodes.Count > 0 Then
            ' The first root is pre-checked only when its text matches this literal. Checking it
            ' cascades to its children through AfterCheck.
            If tvContacts.Nodes(0).Text = "Μόνιμοι Παραλήπτες" Then
                tvContacts.Nodes(0).Checked = True
            End If
        End If
        CalculateTotalAndSingleRecepients()
    End Sub

    Private Function GetCheckedChildNodes(ByVal nodes As TreeNodeCollection) As TreeNode()
        Dim nodelist As New List(Of TreeNode)

        For Each node As TreeNode In nodes
            ' Only checked leaves below root level are collected. A root is never returned, even
            ' when it has no children. The search recurses through every branch, checked or not.
            If node.Checked AndAlso node.Level > 0 AndAlso node.Nodes.Count = 0 Then
                nodelist.Add(node)
            End If
            nodelist.AddRange(GetCheckedChildNodes(node.Nodes))
        Next
        Return nodelist.ToArray
    End Function
    Private Sub TvContacts_AfterCheck(ByVal sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tvContacts.AfterCheck
        Me.Cursor = Cursors.WaitCursor
        UpdateCounters = True
        If e.Node.Nodes.Count > 0 Then
            For Each cn As TreeNode In e.Node.Nodes
                ' Setting Checked raises AfterCheck again for each child, so the state cascades
                ' down through every level.
                cn.Checked = e.Node.Checked
            Next
        End If
    End Sub
    Private Function GetCheckedChildNodesTelephones(ByVal nodes() As TreeNode) As String()
        Dim lTelephonesList As New List(Of String)
        For Each node As TreeNode In nodes
            Dim sTel As String = SendSMS.GetTelephone(node.Text, GetSelectedPhone)
            If sTel <> "" Then
                ' A value with commas holds several numbers. Each part is added separately, and
                ' duplicates from any node are skipped.
                If Not sTel.Contains(",") Then
                    If lTelephonesList.Contains(sTel) = False Then
                        lTelephonesList.Add(sTel)
                    End If
                Else
                    Dim s() As String = Split(sTel, ",")
                    For Each str As String In s
                        If lTelephonesList.Contains(str) = False Then
                            lTelephonesList.Add(str)
                        End If
                    Next
                End If
            End If
        Next

        Dim strotel() As String
        strotel = Split(txtExtraNumbers.Text, ";")
        For Each s As String In strotel
            ' Only entries exactly 8 characters long are kept. For example, "12345678;999" adds
            ' only the first entry.
            If s.Length = 8 Then
                If lTelephonesList.Contains(s) = False Then
                    lTelephonesList.Add(s)
                End If
            End If
        Next
        Return lTelephonesList.ToArray
    End Function

    Private Sub LoadStartScreen()
        Me.Cursor = Cursors.WaitCursor

        Dim sSql As String

        ' The current selection is remembered because clearing Items would otherwise lose it.
        Dim text As [String] = cbSMSPROVIDER.Text
        cbSMSPROVIDER.Items.Clear()
        sSql = "SELECT smsProviderName FROM tblSMS"
        Dim dt As DataTable = RunSqlAccessR(sSql, -10, 0)
        For Each r As DataRow In dt.Rows
            cbSMSPROVIDER.Items.Add(r("smsProviderName"))
        Next
        sSql = "SELECT smsProviderID, smsProviderName, smsUserName, smsPassword, smsSecretKey, smsProviderDefault, smsProviderEnabled, Cost FROM tblSMS WHERE smsProviderEnabled=1 AND smsProviderDefault=1"
        dt = RunSqlAccessR(sSql, -10, 0)
        If dt.Rows.Count > 0 Then
            If text <> "" Then
                cbSMSPROVIDER.Text = text
                ' If the remembered text matches no listed provider, SelectedIndex is -1, and the
                ' combo falls back to the first enabled default provider.
                If cbSMSPROVIDER.SelectedIndex = -1 Then
                    cbSMSPROVIDER.Text = dt.Rows(0)("smsProviderName")
                End If
            Else
                cbSMSPROVIDER.Text = dt.Rows(0)("smsProviderName")
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub ToolStripMenuItem_ProviderSettings_Click(sender As Object, e As System.EventArgs) Handles ToolStripMenuItem_ProviderSettings.Click
        Me.Cursor = Cursors.WaitCursor
        Dim fsm As New frmSMSsettings
        fsm.ShowDialog()
        fsm.Dispose()
        fsm = Nothing
        ' Reloading after the modal dialog closes shows any provider changes made there.
        LoadStartScreen()
        Me.Cursor = Cursors.Default
    End Sub

    Private Function GetSelectedPhone() As Integer
        Dim i As Integer = 0
        ' Find the selected index radiobutoon
        Dim rd As RadioButton = Me.Controls.OfType(Of RadioButton)().Where(Function(r) r.Checked).FirstOrDefault()
        ' Returns the Tag of the first checked RadioButton, converted to Integer. Only radio
        ' buttons placed directly on the form are searched; those inside containers are not.
        i = Me.Controls.OfType(Of RadioButton)().Where(Function(r) r.Checked).FirstOrDefault().Tag
        Return i
    End Function
End Class
