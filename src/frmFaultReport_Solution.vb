''' <summary>
''' Records a new solution for a reported PC problem, or shows a saved one for viewing, editing or
''' deletion. The caller sets both ID properties before the form loads. Load branches on whether the
''' solution ID is -1. For a new solution, LoadStartScreen fills the lists and LoadProblem fills the
''' reported problem, then LoadDetailsFromPrevSol overlays values from the latest earlier solution.
''' For a saved solution, LoadSolution fills the fields and covers each combo with a read-only
''' textbox named "txt" plus the combo's name, which BtnEdit_Click later swaps back. BtnSave_Click
''' repeats the -1 test to choose between insert and update.
''' </summary>
Public Class frmFaultReport_Solution
    ''' <summary>
    ''' -1 marks a solution not yet saved. Load and BtnSave_Click both branch on it. The String
    ''' property setter converts implicitly, so callers must pass numeric text.
    ''' </summary>
    Public _PCProblems_SolutionID As Integer = -1
    Public Property PCProblems_SolutionID() As String
        Get
            Return _PCProblems_SolutionID
        End Get
        Set(value As String)
            _PCProblems_SolutionID = value
        End Set
    End Property
    ''' <summary>
    ''' Identifies the reported problem. It is used to load that problem, to filter earlier
    ''' solutions, and as the problem ID written on save.
    ''' </summary>
    Public _PCProblems_ReportedProblemID As Integer = -1
    Public Property PCProblems_ReportedProblemID() As String
        Get
            Return _PCProblems_ReportedProblemID
        End Get
        Set(value As String)
            _PCProblems_ReportedProblemID = value
        End Set
    End Property

    Private Sub FrmFaultReport_Solution_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Cursor = Cursors.WaitCursor
        ' The TimeSpent picker holds a duration as a time of day. Resetting it to midnight today
        ' means 00:00 stands for "no time entered", which BtnSave_Click refuses.
        dtpTimeSpent.Value = CDate((Now.ToString("yyyy/MM/dd")) & " 00:00")
        If _PCProblems_SolutionID = -1 Then
            'new solution
            LoadStartScreen()
            ' Runs after LoadStartScreen, so any earlier solution's values overwrite those just
            ' filled in by LoadProblem.
            LoadDetailsFromPrevSol()
        Else
            'existing solution
            'so, we have to distinct between enabled and disabled controls

            For Each c As Control In Me.Controls
                ' Only the form's direct child controls are locked here. The textboxes that
                ' LoadSolution adds afterwards set ReadOnly themselves.
                If TypeOf c Is TextBox Then
                    DirectCast(c, TextBox).ReadOnly = True
                End If
                If TypeOf c Is DateTimePicker Then
                    DirectCast(c, DateTimePicker).Enabled = False
                End If
            Next
            LoadStartScreen()
            LoadSolution()
            btnSave.Visible = False
            'Check if the user is allowed to edit the current problem
            CopyTabletblExtraDuties_()
            Dim timeOvertime As Boolean
            ' True when the copied tblExtraDuties_ holds at least one row for the current teacher
            ' with dtType 8.
            timeOvertime = tblExtraDuties_.AsEnumerable().Where(Function(ted) (ted("dtTeacherName") = TeacherName And ted("dtType") = 8)).Select(Function(ted) ted).Count > 0
            ' Edit and delete are offered when UserPrivilages returns 0 or such a row exists.
            ' Otherwise the saved solution stays view-only.
            If UserPrivilages() = 0 Or timeOvertime Then
                btnEdit.Visible = True
                cmdDelete.Visible = True
            Else
                btnEdit.Visible = False
                cmdDelete.Visible = False
            End If
        End If

        Me.Cursor = Cursors.Default
    End Sub
    Private Sub LoadStartScreen()
        Dim tbl As DataTable
        Dim sql As String

        '===================RespondedTeacherName===================
        sql = "SELECT RespondedTeacherName FROM tblPCProblems_Solution WHERE PCProblems_SolutionID=" & _PCProblems_SolutionID
        ' For a new solution the ID is -1, so no row matches and the current TeacherName is shown
        ' as the responder.
        tbl = RunSqlAccessR(sql, -10, 0)
        If tbl.Rows.Count > 0 Then
            lblRespondedTeacherName.Text = tbl.Rows(0)("RespondedTeacherName")
        Else
            lblRespondedTeacherName.Text = TeacherName
        End If
        '=========================Problem==========================
        sql = "SELECT tblPCProblems_DeviceTypeID, DeviceType FROM tblPCProblems_DeviceType ORDER BY DeviceType"
        tbl = RunSqlAccessR(sql, -10, 0)
        'Pass values to the combobox
        If tbl.Rows.Count > 0 Then
            ' The handler is detached while binding, so that setting DataSource and SelectedIndex
            ' does not reload the reported-problem list. Index -1 leaves no device type selected
            ' until LoadProblem sets one.
            RemoveHandler cbDeviceType.SelectedIndexChanged, AddressOf CbDeviceType_SelectedIndexChanged
            cbDeviceType.DataSource = tbl
            cbDeviceType.DisplayMember = "DeviceType"
            cbDeviceType.ValueMember = "tblPCProblems_DeviceTypeID"
            cbDeviceType.SelectedIndex = -1
            AddHandler cbDeviceType.SelectedIndexChanged, AddressOf CbDeviceType_SelectedIndexChanged

        End If

        ' The solved date defaults to the database server's clock rather than the local machine's.
        dtpSolvedDate.Value = GetDateTimeFromSQLServer()

        LoadProblem()
    End Sub
    Private Sub LoadProblem()

        Dim tbl As DataTable
        Dim sql As String

        ' Assumes the procedure returns at least one row. Only row 0 is read.
        sql = "EXECUTE LoadPCProblem N'" & My.Settings.xGUID & "', " & _PCProblems_ReportedProblemID
        tbl = RunSqlAccessR(sql, -10, 0)
        'Fill the reported problem in the solution form
        cbDeviceType.SelectedValue = tbl.Rows(0)("Τύπος Συσκευής")
        ' Must follow the device type assignment. Setting cbDeviceType.SelectedValue fires the
        ' handler, which rebinds cbReportedProblem and selects its first entry.
        cbReportedProblem.SelectedValue = tbl.Rows(0)("Πρόβλημα")
        txtDeviceNameAsReported.Text = tbl.Rows(0)("Όνομα Συσκευής")

    End Sub
    Private Sub LoadDetailsFromPrevSol()
        Dim tbl, tbl2 As DataTable
        Dim sql As String
        ' Passing -1 fetches solutions from the procedure, which are then narrowed in memory by
        ' C_ID.
        sql = "EXECUTE LoadPCSolution N'" & My.Settings.xGUID & "', " & -1
        tbl = RunSqlAccessR(sql, -10, 0)
        tbl2 = Nothing
        Try
            ' CopyToDataTable throws when no row matches. The empty Catch then leaves every field
            ' as LoadProblem set it.
            tbl2 = tbl.Select("C_ID=" & _PCProblems_ReportedProblemID).CopyToDataTable
            ' The last matching row is taken; for example, with three matches, index 2 is used.
            ' Which row that is depends on the order the procedure returns.
            txtSerialNumber.Text = tbl2.Rows(tbl2.Rows.Count - 1)("Σειριακός Αριθμός")
            txtDiagnosedProblem.Text = tbl2.Rows(tbl2.Rows.Count - 1)("Πρόβλημα που εντοπίστηκε")
            cbDeviceType.SelectedValue = tbl2.Rows(tbl2.Rows.Count - 1)("Τύπος Συσκευής")
            cbReportedProblem.SelectedValue = tbl2.Rows(tbl2.Rows.Count - 1)("Πρόβλημα")
            txtDeviceNameAsReported.Text = tbl2.Rows(tbl2.Rows.Count - 1)("Όνομα Συσκευής")
        Catch ex As Exception
            'no solution
        End Try
    End Sub
    Private Sub LoadSolution()

        Dim tbl As DataTable
        Dim sql As String

        sql = "EXECUTE LoadPCSolution N'" & My.Settings.xGUID & "', " & _PCProblems_SolutionID
        tbl = RunSqlAccessR(sql, -10, 0)
        ' Device type is set before reported problem for the same reason as in LoadProblem.
        cbDeviceType.SelectedValue = tbl.Rows(0)("Τύπος Συσκευής")
        txtDeviceNameAsReported.Text = tbl.Rows(0)("Όνομα Συσκευής")
        txtSerialNumber.Text = tbl.Rows(0)("Σειριακός Αριθμός")
        cbReportedProblem.SelectedValue = tbl.Rows(0)("Πρόβλημα")
        txtDiagnosedProblem.Text = tbl.Rows(0)("Πρόβλημα που εντοπίστηκε")
        txtSolution.Text = tbl.Rows(0)("Λύση")
        dtpSolvedDate.Value = tbl.Rows(0)("Ημ. Επίλυσης")
        ' The stored duration text is appended to today's date, e.g. "yyyy/MM/dd" plus " 01:30",
        ' so the picker shows it as a time of day.
        dtpTimeSpent.Value = CDate((Now.ToString("yyyy/MM/dd")) & " " & Convert.ToString(tbl.Rows(0)("Χρόνος Λύσης")))

        ' Each combo is hidden behind a read-only textbox at the same position showing its current
        ' text. BtnEdit_Click finds each pair by the "txt" prefix.
        For Each c As Control In Me.Controls
            If TypeOf c Is ComboBox Then
                'Disable combos, and add textbox, in order to display reported problem
                Dim txt As New TextBox
                With txt
                    .Name = "txt" & c.Name
                    .Text = c.Text
                    .Location = New Point(c.Left, c.Top)
                    .Size = New Size(c.Width, c.Height)
                    .ReadOnly = True
                End With
                Me.Controls.Add(txt)
                DirectCast(c, ComboBox).Visible = False
            End If
        Next
    End Sub
    Private Sub CbDeviceType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbDeviceType.SelectedIndexChanged
        Dim selectedDeviceType As Integer = -1
        ' SelectedValue is converted to Integer and used directly in the query filter.
        selectedDeviceType = cbDeviceType.SelectedValue

        Dim tbl As DataTable
        Dim sql As String

        sql = "SELECT tblPCProblems_ReportedProblemID AS ID, ReportedProblem AS [Περιγραφή Προβλήματος] FROM tblPCProblems_ReportedProblem" _
             & " WHERE DeviceType = " & selectedDeviceType
        tbl = RunSqlAccessR(sql, -10, 0)
        'Pass values to the combobox
        If tbl.Rows.Count > 0 Then
            ' When a device type has no reported problems, this block is skipped and
            ' cbReportedProblem keeps its previous list.
            cbReportedProblem.DataSource = tbl
            cbReportedProblem.DisplayMember = "Περιγραφή Προβλήματος"
            cbReportedProblem.ValueMember = "ID"
            ' Always selects the first entry, so a specific reported problem must be assigned
            ' after the device type.
            cbReportedProblem.SelectedIndex = 0
        End If
    End Sub

    Private Sub BtnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Me.Cursor = Cursors.WaitCursor

        Dim sql As String

        Dim frmFaultReport_Solution_ReportedProblemID As Integer = _PCProblems_ReportedProblemID
        Dim frmFaultReport_Solution_DeviceTypeID As Integer = cbDeviceType.SelectedValue
        ' Single quotes are stripped from the free-text fields. Only the teacher name below
        ' doubles them instead, which keeps the quote inside the SQL literal.
        Dim frmFaultReport_Solution_DeviceNameAsSolved As String = Replace(txtDeviceNameAsReported.Text, "'", "")
        Dim frmFaultReport_Solution_DeviceSerialNumber As String = Replace(txtSerialNumber.Text, "'", "")
        Dim frmFaultReport_Solution_ReportedProblemAsSolved As Integer = cbReportedProblem.SelectedValue
        Dim frmFaultReport_Solution_RespondedTeacherName As String = Replace(lblRespondedTeacherName.Text, "'", "''")
        Dim frmFaultReport_Solution_DiagnosedProblem As String = Replace(txtDiagnosedProblem.Text, "'", "")
        Dim frmFaultReport_Solution_Solution As String = Replace(txtSolution.Text, "'", "")
        Dim frmFaultReport_Solution_SolvedDate As Date = dtpSolvedDate.Value
        ' Only the HH:mm part of this value is used. A value of 00:00 blocks the save.
        Dim frmFaultReport_Solution_TimeSpent As DateTimeOffset = dtpTimeSpent.Value

        'Control for time 
        If frmFaultReport_Solution_TimeSpent.ToString("HH:mm") = "00:00" Then
            MsgBox("Δεν έχετε δηλώσει χρόνο για την ενέργεια αυτή. Δηλώστε χρόνο και δοκιμάστε ξανά.", MsgBoxStyle.Critical, "Αδύνατη Αποθήκευση")
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        ' A new solution goes through the SavePCSolution procedure. A saved one is updated in
        ' place by its ID.
        If _PCProblems_SolutionID = -1 Then

            sql = "EXEC SavePCSolution N'" & My.Settings.xGUID & "', " & frmFaultReport_Solution_ReportedProblemID & ", " _
                & frmFaultReport_Solution_DeviceTypeID & ", N'" & frmFaultReport_Solution_DeviceNameAsSolved & "', N'" _
                & frmFaultReport_Solution_DeviceSerialNumber & "', " & frmFaultReport_Solution_ReportedProblemAsSolved _
                & ", N'" & frmFaultReport_Solution_RespondedTeacherName & "', N'" & frmFaultReport_Solution_DiagnosedProblem _
                & "', N'" & frmFaultReport_Solution_Solution & "', N'" & frmFaultReport_Solution_SolvedDate.ToString("yyyy/MM/dd HH:mm:ss") _
                & "', N'" & frmFaultReport_Solution_TimeSpent.ToString("HH:mm") & "'"
        Else
            sql = "UPDATE tblPCProblems_Solution SET tblPCProblems_ReportedProblemID = " & frmFaultReport_Solution_ReportedProblemID _
                & ", DeviceTypeAsSolved = " & frmFaultReport_Solution_DeviceTypeID _
                & ", DeviceNameAsSolved = '" & frmFaultReport_Solution_DeviceNameAsSolved _
                & "', DeviceSerialNumber = '" & frmFaultReport_Solution_DeviceSerialNumber _
                & "', ReportedProblemAsSolved = " & frmFaultReport_Solution_ReportedProblemAsSolved _
                & ", RespondedTeacherName = '" & frmFaultReport_Solution_RespondedTeacherName _
                & "', DiagnosedProblem = '" & frmFaultReport_Solution_DiagnosedProblem _
                & "', Solution = '" & frmFaultReport_Solution_Solution _
                & "', SolvedDate = '" & frmFaultReport_Solution_SolvedDate.ToString("yyyy/MM/dd HH:mm:ss") _
                & "', TimeSpent = '" & frmFaultReport_Solution_TimeSpent.ToString("HH:mm") _
                & "' WHERE PCProblems_SolutionID =" & PCProblems_SolutionID
        End If
        ' The call's result is not checked before the success message is shown and the form
        ' closes.
        RunSqlAccessR(sql, -10, 0)
        MsgBox("Η αναφορά αποθηκεύτηκε με επιτυχία.", MsgBoxStyle.Information, "Αποθήκευση")
        Me.Cursor = Cursors.Default
        Me.Close()
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    Private Sub CmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click
        'ask user if he wants to delete it
        Dim msg As MsgBoxResult = MsgBox("Σίγουρα θέλετε να διαγράψετε την τρέχουσα ενέργεια;" & vbNewLine _
               & "Αν διαγραφεί η ενέργεια δεν μπορεί να ανακτηθεί.", MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "Διαγραφή ενέργειας")

        If msg = MsgBoxResult.Yes Then
            Dim sql As String

            ' Removes only the row for this form's solution ID, and only after the user answers
            ' Yes.
            sql = "DELETE FROM tblPCProblems_Solution WHERE PCProblems_SolutionID =" & PCProblems_SolutionID
            RunSqlAccessR(sql, -10, 0)
            MsgBox("Η τρέχουσα ενέργεια έχει διαγραφεί με επιτυχία.", MsgBoxStyle.Information, "Διαγραφή ενέργειας")
            Me.Close()
        Else
            MsgBox("Η διαγραφή ακυρώθηκε.", MsgBoxStyle.Information, "Διαγραφή ενέργειας")
        End If
    End Sub

    Private Sub BtnEdit_Click(sender As Object, e As EventArgs) Handles btnEdit.Click
        ' For each combo, the matching "txt" textbox is found by name and hidden, and the combo is
        ' shown again. The textboxes stay in Controls, only hidden.
        For Each c As Control In Me.Controls
            If TypeOf c Is ComboBox Then
                For Each txt As Control In Me.Controls
                    If TypeOf txt Is TextBox Then
                        If "txt" & c.Name = txt.Name Then
                            DirectCast(c, ComboBox).Visible = True
                            DirectCast(txt, TextBox).Visible = False
                        End If
                    End If
                Next
            End If
        Next

        For Each c As Control In Me.Controls
            ' Also clears ReadOnly on the hidden "txt" textboxes, though they are no longer
            ' visible.
            If TypeOf c Is TextBox Then
                DirectCast(c, TextBox).ReadOnly = False
            End If
            If TypeOf c Is DateTimePicker Then
                DirectCast(c, DateTimePicker).Enabled = True
            End If
        Next
        ' Save becomes the only way forward. With the ID not -1, BtnSave_Click issues the UPDATE.
        btnSave.Visible = True
        btnEdit.Visible = False
        cmdDelete.Visible = False
        ' The label is replaced with the current teacher, so saving an edit records the editor as
        ' the responder.
        lblRespondedTeacherName.Text = TeacherName


    End Sub

End Class
