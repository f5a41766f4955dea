' Shows a report grid of absences or delays for one date. On load, the form takes the date set
' through Date2Display and ticks the excuse/permit box, then fills the grid. LoaddgvTotals reads
' the period text boxes of the visible tab. On unreadable input it shows that tab's error label
' and stops; otherwise it queries the matching rows and shows them with counts of distinct
' students and of rows.
Partial Public Class frmReport_SMS
    Inherits System.Windows.Forms.Form

    Public Property Date2Display As DateTime
        Get
            Return _Date2Display
        End Get
        Set(value As DateTime)
            _Date2Display = value
        End Set
    End Property

    Private Sub FrmReport_SMS_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        dtpTotals.Value = _Date2Display
        ' The handler is detached while the box is ticked in code, so CheckedChanged does not fire
        ' here; the grid is loaded once below instead.
        RemoveHandler chkShowExcusePermit.CheckedChanged, AddressOf chkShowExcusePermit_CheckedChanged
        chkShowExcusePermit.Checked = True
        AddHandler chkShowExcusePermit.CheckedChanged, AddressOf chkShowExcusePermit_CheckedChanged


        LoaddgvTotals()
    End Sub


    Private Sub LoaddgvTotals()
        dgvTotals.DataSource = Nothing
        Dim dt As DataTable = Nothing

        If TabControl1.TabPages("TabPage1").Visible Then
            Dim Prperiod_arr() As Integer = Nothing
            Dim Abperiod_arr() As Integer = Nothing
            Dim error_perArr() As Integer = Nothing

            ' A non-Nothing error array means the text could not be parsed; an empty period array
            ' is also treated as an error here.
            GetAbOrPrPeriods(txtAbForPeriod.Text, Prperiod_arr, error_perArr)
            If Not IsNothing(error_perArr) OrElse IsNothing(Prperiod_arr) Then
                lblErrorAb.Visible = True
                Return
            Else
                lblErrorAb.Visible = False
            End If

            GetAbOrPrPeriods(txtPrForPeriod.Text, Abperiod_arr, error_perArr)
            If Not IsNothing(error_perArr) Then
                lblErrorPr.Visible = True
                Return
            Else
                lblErrorPr.Visible = False
            End If

            Dim AtleastOnePeriodPr As Boolean = chkAtleastOnePr.Checked
            Dim AtleastOnePeriodAb As Boolean = chkAtleastOneAb.Checked
            Dim ShowExcusePermit As Boolean = chkShowExcusePermit.Checked
            ' The date is passed as text in yyyy/MM/dd form, e.g. 2 March 2024 becomes
            ' "2024/03/02".
            dt = GetAbsentsMatchingCriteria(Prperiod_arr, Abperiod_arr, AtleastOnePeriodPr, AtleastOnePeriodAb, dtpTotals.Value.ToString("yyyy/MM/dd"), ShowExcusePermit)


        End If


        If TabControl1.TabPages("TabPage2").Visible Then
            Dim Delperiod_arr() As Integer = Nothing
            Dim error_perArr() As Integer = Nothing

            GetDelPeriods(txtDelForPeriod.Text, Delperiod_arr, error_perArr)
            If Not IsNothing(error_perArr) Then
                lblErrorDel.Visible = True
                Return
            Else
                lblErrorDel.Visible = False
            End If

            dt = GetDelaysMatchingCriteria(Delperiod_arr, dtpTotals.Value.ToString("yyyy/MM/dd"))
        End If

        ' Students are counted once per distinct AM value, so one student with three matching rows
        ' adds one here and three to the row total.
        Dim uniqueStudents = (From row In dt
                              Select row.Field(Of String)("AM")).Distinct
        lblTotStudents.Text = uniqueStudents.Count


        lblTotAbscents.Text = dt.Rows.Count
        dgvTotals.DataSource = dt

    End Sub


End Class
