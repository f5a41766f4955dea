' Adjusts a shared dictionary of semester and holiday dates to the current school year, and turns
' grid columns into lookup combo box columns. The date routine first shifts all eight stored dates
' by one year offset, then overwrites entries with dates from the school schedule rows. Each
' column routine builds a two-column key/value DataTable from a dictionary. It then swaps the
' named grid column for a combo box column bound to the same data property, so cells keep storing
' keys but show the mapped values.
Imports System.Data.SqlClient

Partial Module MyModule
    Public Sub LoadNewSemestersDic()
        ' Loads the schedule table only on first use, so later calls reuse the cached copy.
        If IsNothing(tblSchooSchedule_) Then CopyTabletblSchooSchedule_()

        Dim ScheduleList As List(Of DataRow) = (From ss In tblSchooSchedule_).ToList

        ' The SQL Server clock gives the default year; a SchoolYear setting overrides it with its
        ' first part, e.g. "2023 - 2024" loses its spaces to become "2023-2024", which yields
        ' 2023.
        Dim CurrentYear As Integer = GetDateTimeFromSQLServer.Year
        Dim SettingsList As List(Of DataRow) = (From stngs In Settings_).ToList
        If SettingsList.Count > 0 Then
            If Not IsDBNull(SettingsList(0)("SchoolYear")) Then
                Dim TempYear As String = SettingsList(0)("SchoolYear")
                TempYear = Replace(TempYear, " ", "")
                CurrentYear = CInt(TempYear.Split(CChar("-"))(0))
            End If
        End If

        ' The offset comes from A_Start alone, and every entry moves by it, so the dates keep
        ' their spacing. For example, with A_Start 2021/09/11 and year 2023, ndiff is 2, and an
        ' Easter entry in 2022 moves to 2024.
        Dim ndiff As Integer = CurrentYear - CDate(SemestersDic("A_Start")).Year
        SemestersDic("A_Start") = CDate(SemestersDic("A_Start")).AddYears(ndiff).ToString("yyyy/MM/dd")
        SemestersDic("A_End") = CDate(SemestersDic("A_End")).AddYears(ndiff).ToString("yyyy/MM/dd")
        SemestersDic("B_Start") = CDate(SemestersDic("B_Start")).AddYears(ndiff).ToString("yyyy/MM/dd")
        SemestersDic("B_End") = CDate(SemestersDic("B_End")).AddYears(ndiff).ToString("yyyy/MM/dd")
        SemestersDic("Christmas_Start") = CDate(SemestersDic("Christmas_Start")).AddYears(ndiff).ToString("yyyy/MM/dd")
        SemestersDic("Christmas_End") = CDate(SemestersDic("Christmas_End")).AddYears(ndiff).ToString("yyyy/MM/dd")
        SemestersDic("Easter_Start") = CDate(SemestersDic("Easter_Start")).AddYears(ndiff).ToString("yyyy/MM/dd")
        SemestersDic("Easter_End") = CDate(SemestersDic("Easter_End")).AddYears(ndiff).ToString("yyyy/MM/dd")

        ' Schedule rows replace the shifted defaults, and when several rows match, the last one
        ' wins. Start and end rows for tetramino 1 and 2 both read StartDate, while xr_type 3 and
        ' 4 set a start and end from one row whatever their tetramino.
        For Each sc In ScheduleList
            If sc("tetramino") = 1 And sc("xr_type") = 1 Then SemestersDic("A_Start") = CDate(sc("StartDate")).ToString("yyyy/MM/dd")
            If sc("tetramino") = 1 And sc("xr_type") = 2 Then SemestersDic("A_End") = CDate(sc("StartDate")).ToString("yyyy/MM/dd")
            If sc("tetramino") = 2 And sc("xr_type") = 1 Then SemestersDic("B_Start") = CDate(sc("StartDate")).ToString("yyyy/MM/dd")
            If sc("tetramino") = 2 And sc("xr_type") = 2 Then SemestersDic("B_End") = CDate(sc("StartDate")).ToString("yyyy/MM/dd")
            If sc("xr_type") = 3 Then
                SemestersDic("Christmas_Start") = CDate(sc("StartDate")).ToString("yyyy/MM/dd")
                SemestersDic("Christmas_End") = CDate(sc("EndDate")).ToString("yyyy/MM/dd")
            End If
            If sc("xr_type") = 4 Then
                SemestersDic("Easter_Start") = CDate(sc("StartDate")).ToString("yyyy/MM/dd")
                SemestersDic("Easter_End") = CDate(sc("EndDate")).ToString("yyyy/MM/dd")
            End If
        Next
    End Sub
    Public Sub ChangeDataGridViewColumnToStringStringComboBoxColumn(Datagridview1 As DataGridView, ColumnName As String, Values As Dictionary(Of String, String))

        Dim dt As New DataTable
        dt.Columns.Add("key", Type.GetType("System.String"))
        dt.Columns.Add(ColumnName, Type.GetType("System.String"))
        For Each kvp In Values
            Dim newRow = dt.NewRow
            newRow("key") = kvp.Key
            newRow(ColumnName) = kvp.Value
            dt.Rows.Add(newRow)
        Next
        ' The old position is read before removal so that the new column goes into the same slot;
        ' it stays 0 when no column has this name.
        Dim MyIndex As Integer = 0
        For Each c As DataGridViewColumn In Datagridview1.Columns
            If c.Name = ColumnName Then
                MyIndex = c.Index
                Exit For
            End If
        Next
        Datagridview1.Columns.Remove(ColumnName)
        Dim col As New DataGridViewComboBoxColumn
        With col
            ' Binding to the same DataPropertyName keeps the column tied to the grid's underlying
            ' data field.
            .DataPropertyName = ColumnName
            .HeaderText = ColumnName
            .Name = ColumnName
            .DataSource = dt
            ' Cells hold the dictionary key and display its value, e.g. key "A" with value "Alpha"
            ' shows Alpha.
            .ValueMember = "key"
            .DisplayMember = ColumnName
        End With
        Datagridview1.Columns.Insert(MyIndex, col)

    End Sub
    ''' <summary>
    ''' Same swap as the string version, with Int32 columns so that integer cell values match the
    ''' keys.
    ''' </summary>
    Public Sub ChangeDataGridViewColumnToIntegerIntegerComboBoxColumn(Datagridview1 As DataGridView, ColumnName As String, Values As Dictionary(Of Integer, Integer))

        Dim dt As New DataTable
        dt.Columns.Add("key", Type.GetType("System.Int32"))
        dt.Columns.Add(ColumnName, Type.GetType("System.Int32"))
        For Each kvp In Values
            Dim newRow = dt.NewRow
            newRow("key") = kvp.Key
            newRow(ColumnName) = kvp.Value
            dt.Rows.Add(newRow)
        Next
        Dim MyIndex As Integer = 0
        For Each c As DataGridViewColumn In Datagridview1.Columns
            If c.Name = ColumnName Then
                MyIndex = c.Index
                Exit For
            End If
        Next
        Datagridview1.Columns.Remove(ColumnName)
        Dim col As New DataGridViewComboBoxColumn
        With col
            .DataPropertyName = ColumnName
            .HeaderText = ColumnName
            .Name = ColumnName
            .DataSource = dt
            .ValueMember = "key"
            .DisplayMember = ColumnName
        End With
        Datagridview1.Columns.Insert(MyIndex, col)

    End Sub
End Module
