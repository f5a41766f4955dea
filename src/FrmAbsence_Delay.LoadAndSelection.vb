' Backs the absence-and-delay form: on load it deletes orphan delay and punishment rows, reads the
' delay-counting and delay-management settings into form fields, fills the punishment choice list
' and then the class grid. Selection then cascades down the grids: a class reloads its students, a
' student reloads subjects and preselects a punishment choice, and a subject stores its row index
' and reloads the dates/periods and added-absence grids. SelectedSubjectRow is the shared state,
' reset to -1 whenever the student changes. Each handler is also bound to DataSourceChanged, so
' rebinding a grid runs the same cascade as a user click.
Partial Public Class FrmAbsence_Delay
    Inherits System.Windows.Forms.Form

    Private Sub DgvClasses_SelectionChanged(sender As Object, e As EventArgs) Handles dgvClasses.SelectionChanged, dgvClasses.DataSourceChanged
        Me.Cursor = Cursors.WaitCursor
        LoaddgvStudents()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub DgvStudents_SelectionChanged(sender As Object, e As EventArgs) Handles dgvStudents.SelectionChanged, dgvStudents.DataSourceChanged
        Me.Cursor = Cursors.WaitCursor

        ' Reset before reloading subjects so the subject handler, which rebinding triggers, stores
        ' the new grid's current index instead of a stale one.
        SelectedSubjectRow = -1
        LoaddgvSubjects()

        If IsNothing(dgvStudents.CurrentRow) = False Then

            Dim StudentID As Integer
            StudentID = dgvStudents.CurrentRow.Cells("ID").Value
            ' Finds this student's delay absences that already have a punishment row; only whether
            ' any exist matters.
            Dim sSql = "SELECT AbsenceID FROM Absence WHERE StudentID=" & StudentID & " AND Delay>0 AND AbsenceID IN (SELECT AbsenceID FROM Absence_Delay_Punishments)"
            Dim tblp As DataTable = RunSqlAccessR(sSql, -10, 0)
            ' Keys match loadcmbPunishmentChoices: no punished delays preselects key 0, otherwise
            ' key 3.
            If tblp.Rows.Count = 0 Then
                cmbPunishmentChoices.SelectedValue = 0
            Else
                cmbPunishmentChoices.SelectedValue = 3
            End If

        End If

        ' Button states are only recalculated in minutes-count mode; otherwise they are left as
        ' they were.
        If PunishDependingOnMinutesCount = True Then
            cmdAddPunishment.Enabled = IsCellDelay()
            ' Adding is allowed only on a delay cell that has no later punishment, so both checks
            ' are ANDed into Enabled.
            cmdAddPunishment.Enabled = cmdAddPunishment.Enabled And (Not IsPunishedLater())

            llblOffence_Assign.Enabled = IsCellPunishment()
            cmdDeletePun.Enabled = IsCellPunishment()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub DgvSubjects_SelectionChanged(sender As Object, e As EventArgs) Handles dgvSubjects.SelectionChanged, dgvSubjects.DataSourceChanged

        ' With no current row the previous index is kept rather than cleared.
        If IsNothing(dgvSubjects.CurrentRow) = False Then
            SelectedSubjectRow = dgvSubjects.CurrentRow.Index
        End If

        LoaddgvDatesPeriods()
        LoaddgvAddedAbsence()

    End Sub


    Private Sub FrmAbsence_Delay_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'deletes orphan rows from tables that dont have relation
        Dim sSql = "DELETE FROM [Absence_Delay] WHERE StudentID NOT IN (SELECT [StudentID] FROM [Students])"
        Dim tblp As DataTable, sSql4 As String
        RunSqlAccessR(sSql, -10, 0)

        sSql = "DELETE FROM Absence_Delay_Punishments WHERE OffenceID NOT IN (SELECT OffenceID FROM tblOffences)"
        RunSqlAccessR(sSql, -10, 0)

        sSql = "SELECT DelayType, DelayCount FROM Settings"
        tblp = RunSqlAccessR(sSql, -10, 0)

        'Ολο το πακέτο έτσι και αλλιώς αφορά τον υπολογισμό καθυστερήσεων ανά καθυστερήσεις.
        'Για παράδειγμα δεν έχει κανένα νόημα να έχει οριστεί ο υπολογισμός ανά ώρες,
        'αν δεν έχει καθοριστεί και πόσα λεπτά είναι μία καθυστέρηση (MinutesPerAbsence)

        AbsencePerMinutes = True
        ' Defaults apply when Settings has no row or DelayType is null; CopyTableSettings_ runs
        ' before any stored value overrides them.
        MinutesPerAbsence = 45
        DelayPerAbsence = 3
        CopyTableSettings_()
        If tblp.Rows.Count > 0 Then
            If (IsDBNull(tblp.Rows(0)("DelayType"))) Then
            Else
                ' DelayType 1 counts per minutes; any other non-null value counts per delays.
                If tblp.Rows(0)("DelayType") = 1 Then
                    AbsencePerMinutes = True
                Else
                    AbsencePerMinutes = False
                End If
                MinutesPerAbsence = tblp.Rows(0)("DelayCount")
                ' Both fields take DelayCount, e.g. DelayCount 5 gives MinutesPerAbsence 5 and
                ' DelayPerAbsence 5, whichever mode is active.
                DelayPerAbsence = MinutesPerAbsence
            End If
        End If


        PunishDependingOnMinutesCount = False
        sSql = "SELECT DelayManagement FROM Settings"
        tblp = RunSqlAccessR(sSql, -10, 0)

        ' A value other than 0 or 1 leaves the mode off.
        If tblp.Rows.Count > 0 AndAlso Not IsDBNull(tblp.Rows(0)("DelayManagement")) Then
            Select Case tblp.Rows(0)("DelayManagement")
                Case 0
                    PunishDependingOnMinutesCount = False
                Case 1
                    PunishDependingOnMinutesCount = True
            End Select
        End If
        cmbPunishmentChoices.SelectedValue = 0
        If PunishDependingOnMinutesCount = True Then
            ' The punishments table is cached only when minutes-count mode needs it.
            sSql = "SELECT * FROM Absence_Delay_Punishments"
            Me.Absence_Delay_Punishments_ = RunSqlAccessR(sSql, -10, 0)
        End If

        Me.loadcmbPunishmentChoices()

        ' SelectionChanged is detached while the classes are bound, then the handler is run once
        ' directly so students load for the initial class.
        RemoveHandler dgvClasses.SelectionChanged, AddressOf DgvClasses_SelectionChanged
        LoadDgvClasses()
        DgvClasses_SelectionChanged(Nothing, Nothing)
        AddHandler dgvClasses.SelectionChanged, AddressOf DgvClasses_SelectionChanged

        ' Removes punishments whose absence row no longer exists, after the grids are loaded.
        sSql4 = "DELETE FROM [Absence_Delay_Punishments] WHERE AbsenceID NOT IN (SELECT [AbsenceID]FROM [Absence])"
        RunSqlAccessR(sSql4, -10, 0)
    End Sub

    Private Sub loadcmbPunishmentChoices()
        Dim PunishmentData As DataTable
        PunishmentData = New DataTable()
        PunishmentData.Columns.Add("text", Type.GetType("System.String"))
        PunishmentData.Columns.Add("value", Type.GetType("System.Int32"))
        ' The keys are the values the student handler selects (0 and 3), so changing a key changes
        ' that preselection.
        Dim dic As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String) From {
            {0, "Παρατήρηση"},
            {3, "8 Περίοδοι Αποβολή"},
            {4, "4 Περίοδοι Αποβολή"},
            {1, "1 Μέρα Αποβολή"},
            {2, "Άλλο"}
        }

        For Each de In dic
            Dim dr As DataRow = PunishmentData.NewRow
            dr("text") = de.Value
            dr("value") = de.Key
            PunishmentData.Rows.Add(dr)
        Next de
        cmbPunishmentChoices.DataSource = PunishmentData
        cmbPunishmentChoices.DisplayMember = "text"
        cmbPunishmentChoices.ValueMember = "value"

        cmbPunishmentChoices.SelectedValue = 0

    End Sub


    Private Sub LoadDgvClasses()
        Dim ClassesList As List(Of String)
        ClassesList = GetYTClasses()
        Dim tbl As DataTable

        tbl = New DataTable()
        tbl.Columns.Add("Τμήμα", Type.GetType("System.String"))

        For Each c As String In ClassesList
            Dim dr = tbl.NewRow()
            dr("Τμήμα") = c
            tbl.Rows.Add(dr)
        Next

        ' Binding with the handler detached avoids a selection-driven reload; AddColoursToClasses
        ' follows because it needs the bound rows.
        RemoveHandler dgvClasses.SelectionChanged, AddressOf DgvClasses_SelectionChanged
        dgvClasses.DataSource = tbl
        AddHandler dgvClasses.SelectionChanged, AddressOf DgvClasses_SelectionChanged

        AddColoursToClasses()
    End Sub

End Class
