' Prepares the report form on load: it moves both date pickers to the server's date, starts the
' background absence copy, fills the class grid, sets the period range and totals, and shows the
' SMS control for privilege level 0 or 2 or for approved extra duties of type 1 or 7. Change
' handlers are detached around each programmatic value change and then invoked once directly. The
' From picker holds a Monday in week mode: setting a Monday puts To on Friday, and any other day
' steps back one day at a time until it reaches Monday.
Partial Public Class frmReport
    Inherits System.Windows.Forms.Form

    Private Sub frmReport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Dates are compared as formatted day strings, so the time of day is ignored; detaching
        ' the handler stops the week logic from running during load.
        If dtpFrom.Value.ToString("yyyy/MM/dd") <> GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") Then
            RemoveHandler dtpFrom.ValueChanged, AddressOf dtpFrom_ValueChanged
            dtpFrom.Value = GetDateTimeFromSQLServer()
            AddHandler dtpFrom.ValueChanged, AddressOf dtpFrom_ValueChanged
        End If
        If dtpTotals.Value.ToString("yyyy/MM/dd") <> GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") Then
            RemoveHandler dtpTotals.ValueChanged, AddressOf dtpTotals_ValueChanged
            dtpTotals.Value = GetDateTimeFromSQLServer()
            AddHandler dtpTotals.ValueChanged, AddressOf dtpTotals_ValueChanged
        End If

        ' RunWorkerAsync throws if the worker is already running, hence the IsBusy check.
        If Not bwCopyTableAbsence.IsBusy Then
            bwCopyTableAbsence.RunWorkerAsync()
        End If

        'Find the Primary dispay width and height in set form Size and location
        Dim ScrWidth = Screen.PrimaryScreen.Bounds.Width
        Dim ScrHeight = Screen.PrimaryScreen.Bounds.Height
        ' If either dimension is small, the form becomes three quarters of the screen with
        ' scrolling, e.g. 800x600 gives 600x450.
        If ScrWidth < 1000 Or ScrHeight < 600 Then
            Me.AutoScroll = True
            Me.Size = New System.Drawing.Size(ScrWidth * 0.75, ScrHeight * 0.75)
        End If

        ' In show-all mode, classes whose AM length is at most AM_Length get type '1' and sort
        ' ahead of type '2'; otherwise only those short-AM classes are listed.
        Dim Sql As String = "SELECT DISTINCT Class AS Τμήμα, CASE WHEN LEN(AM) <=" & AM_Length & " THEN '1' ELSE '2' END AS TmhmaType FROM Students WHERE class<>'' ORDER BY TmhmaType "
        If Not chkShowAll.Checked Then
            Sql = "SELECT DISTINCT Class AS Τμήμα FROM students WHERE class<>'' AND LEN(AM)<=" & AM_Length & " ORDER BY Class"
        End If

        Dim dt As DataTable = RunSqlAccessR(Sql, -10, 0)
        If dt.Rows.Count > 0 Then
            ' Keeps binding and first-cell selection from firing the handler; it is called once
            ' explicitly after the periods are set.
            RemoveHandler dgvClasses.SelectionChanged, AddressOf dgvClasses_SelectionChanged

            dgvClasses.DataSource = dt
            dgvClasses.CurrentCell = dgvClasses.Item(0, 0)
            AddHandler dgvClasses.SelectionChanged, AddressOf dgvClasses_SelectionChanged
        Else
            lblNoData.Text = "Δεν υπάρχουν δεδομένα..."
            lblNoData.Visible = True
        End If

        AddHandler cmbFromPeriod.KeyPress, AddressOf CheckForNumbers
        AddHandler cmbToPeriod.KeyPress, AddressOf CheckForNumbers
        AddHandler cmbFromPeriod.Validated, AddressOf cmb_Validated
        AddHandler cmbToPeriod.Validated, AddressOf cmb_Validated

        RemoveHandler dgvTotals.SelectionChanged, AddressOf dgvTotals_SelectionChanged
        dgvTotals_DataSourceChanged(Nothing, Nothing)
        AddHandler dgvTotals.SelectionChanged, AddressOf dgvTotals_SelectionChanged

        Me.WindowState = FormWindowState.Maximized

        SetDgvTotalMessages()

        ' Periods 1 to 8 are set without firing the handler, so showTotals runs only once.
        RemoveHandler cmbFromPeriod.SelectedIndexChanged, AddressOf cmbFromToPeriod_SelectedIndexChanged
        RemoveHandler cmbToPeriod.SelectedIndexChanged, AddressOf cmbFromToPeriod_SelectedIndexChanged
        cmbFromPeriod.Text = 1
        cmbToPeriod.Text = 8
        AddHandler cmbFromPeriod.SelectedIndexChanged, AddressOf cmbFromToPeriod_SelectedIndexChanged
        AddHandler cmbToPeriod.SelectedIndexChanged, AddressOf cmbFromToPeriod_SelectedIndexChanged
        showTotals()
        dgvClasses_SelectionChanged(dgvClasses, Nothing)

        If UserPrivilages() = 0 Or UserPrivilages() = 2 Then
            SMS.Visible = True
            cmdExport2Excel.Width = 67
        End If

        ' Single quotes in TeacherName are doubled so the name stays inside the SQL string
        ' literal.
        Sql = "SELECT * FROM tblExtraDuties WHERE dtApproved = 1 And dtTeacherName='" & Replace(TeacherName, "'", "''") & "';"

        dt = RunSqlAccessR(Sql, -10, 0)

        If dt.Rows.Count > 0 Then
            ' Each distinct dtType is converted to Integer in the loop.
            Dim dttype As IEnumerable(Of Object) = (From dt_type In dt Select dt_type("dtType")).Distinct()
            For Each i As Integer In dttype
                If i = 7 Or i = 1 Then
                    SMS.Visible = True
                    cmdExport2Excel.Width = 67
                End If
            Next
        End If
        SetSelect(Me)
    End Sub

    Private Sub dtpFrom_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFrom.ValueChanged
        If dtpTo.Enabled = True Then
            ' Week mode: a Monday such as the 3rd puts To on Friday the 7th.
            If dtpFrom.Value.DayOfWeek = DayOfWeek.Monday Then
                'AN EPELEKSE DEFTERA THA EMFANISEI OLH THN EVDOMADA MEXRI KAI PARASKEVI.

                dtpTo.Value = dtpFrom.Value.AddDays(4)
                ShowWeek()
            Else
                ' Stepping back one day re-fires this handler until Monday, e.g. Thursday takes
                ' three steps.
                SetDtpToFirstDayOfWeek()
            End If

        Else
            ' Single-day mode stores the chosen date in Selected_dt and shows that day's class
            ' absences.
            If dtpFrom.Value.DayOfWeek = DayOfWeek.Monday Then
                dtpTo.Value = dtpFrom.Value.AddDays(4)
            End If
            Selected_dt = dtpFrom.Value
            ShowClassAbsents()
        End If
    End Sub

    ''' <summary>
    ''' Returns False after stepping back and True when From is already Monday; there is no declared
    ''' return type, so the result is an Object.
    ''' </summary>
    Private Function SetDtpToFirstDayOfWeek()
        If dtpFrom.Value.DayOfWeek <> DayOfWeek.Monday Then
            dtpFrom.Value = dtpFrom.Value.AddDays(-1)
            Return False
        Else
            ' On a Monday server date, the handler is called directly so the week is shown.
            If GetDateTimeFromSQLServer.DayOfWeek <> DayOfWeek.Monday Then
                Return True
            Else
                dtpFrom_ValueChanged(Nothing, Nothing)
                Return True
            End If
        End If
    End Function

End Class
