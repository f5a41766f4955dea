' Builds the period timetable for the chosen date and prepares the form when it loads.
' DecideOrario reads the per7, per8 and days8 strings from the DecideOrario procedure and splits
' each period entry into a start and end pair. It picks the eight-period table when the picked
' date's day name appears in days8, then sets NoOfPer. Form1_Load moves the date picker to the
' server date, then calls DecideOrario so the timetable matches that date, before checking the
' school year and loading the user's preference and the extra rooms.
#Region " Imports "

Imports System.Globalization

#End Region

Partial Public Class FrmSubstitutes
    Inherits System.Windows.Forms.Form

#Region "Functions for the calendar"

    Private Sub DecideOrario()
        Dim sqlquery As String = "EXEC DecideOrario"
        Dim result As Integer = -10
        Dim dataset As DataTable = RunSqlAccessR(sqlquery, result, 0)

        Dim TempOrario As String()
        Dim t As Integer

        'for periods of 7
        Dim orario6(6, 1) As String
        t = 0
        ' Each ";"-separated entry is expected as "start-end", and orario6 has room for seven
        ' entries.
        TempOrario = Split(dataset.Rows(0).Item("per7"), ";")
        For Each strTemp In TempOrario
            Dim PerTime As String() = Split(strTemp, "-")
            orario6(t, 0) = PerTime(0)
            orario6(t, 1) = PerTime(1)

            t += 1
        Next

        'for periods of 8
        Dim orario7(7, 1) As String
        t = 0
        TempOrario = Split(dataset.Rows(0).Item("per8"), ";")
        For Each strTemp In TempOrario
            Dim PerTime As String() = Split(strTemp, "-")
            orario7(t, 0) = PerTime(0)
            orario7(t, 1) = PerTime(1)

            t += 1
        Next

        ' An empty days8 splits into a single empty string, so hasoctaoro is False.
        Dim s As String() = Split(dataset.Rows(0).Item("days8"), ";")
        ' True when days8 names any day.
        hasoctaoro = s(0) <> ""

        ' A date whose day name is in days8 uses the eight-period table; every other day uses the
        ' seven-period one.
        If s.Contains(MyModule.GetDayNameByDate(DateTimePicker1.Value)) Then
            orario = orario7
        Else
            orario = orario6
        End If

        ' Length counts both columns of the array, so an 8x2 table gives 16/2 = 8 periods.
        NoOfPer = Int(orario.Length / 2) ' get number of periods
    End Sub


#End Region


    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load


        frmSubstitutes_Reason.DeleteRemovedAbsents()
        Dim sqlquery As String = "SELECT Sub_ExoBD FROM Settings"
        Dim result As Integer = -10
        Dim dataset As DataTable = RunSqlAccessR(sqlquery, result, 0)
        If Not IsDBNull(dataset.Rows(0).Item("Sub_ExoBD")) Then
            Sub_ExoBD = dataset.Rows(0).Item("Sub_ExoBD")
        End If

        ' Only the date parts are compared, so differences in time of day do not reset the picker.
        ' The handler is detached so this assignment does not run the change logic before
        ' DecideOrario below.
        If DateTimePicker1.Value.ToString("yyyy/MM/dd") <> MyModule.GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") Then
            RemoveHandler DateTimePicker1.ValueChanged, AddressOf DateTimePicker1_ValueChanged
            DateTimePicker1.Value = MyModule.GetDateTimeFromSQLServer
            AddHandler DateTimePicker1.ValueChanged, AddressOf DateTimePicker1_ValueChanged
        End If
        DecideOrario()
        Dim lstRec = From Settings As DataRow In Settings_ Select Settings.Item("SchoolYear")
        ' Only the first Settings row is checked, and the form closes when its SchoolYear is null.
        If IsDBNull(lstRec(0)) Then
            MsgBox("Δεν έχετε ορίσει σχολική χρονιά. Παρακαλώ διορθώστε και δοκιμάστε ξανά.", MsgBoxStyle.Critical, "Σφάλμα")
            Me.Close()
        End If

        Dim ws As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim hs As Integer = Screen.PrimaryScreen.Bounds.Height
        ' Screens smaller than 1000x600 get scrolling and a window at 75% of the screen size. For
        ' example, 960x540 gives 720x405.
        If ws < 1000 Or hs < 600 Then
            Me.AutoScroll = True
            Me.Size = New Size(ws * 0.75, hs * 0.75)
        End If


        rbTeachers.Checked = True
        ' Single quotes are doubled so the user ID stays a valid SQL literal.
        Dim sqlquery1 As String = "SELECT MaxStudentsToLeaveOut FROM tblUserPreferences WHERE UserID ='" & Replace(CStr(CurrentUserID), "'", "''") & "'"
        Dim result1 As Integer = -10
        Dim userp As DataTable = RunSqlAccessR(sqlquery1, result1, 0)
        ' The handler is detached while the value is set, so setting 15 and then the stored value
        ' does not fire it. The stored value replaces 15 only when a row with a non-null value
        ' exists.
        RemoveHandler dudMaxOut.SelectedItemChanged, AddressOf DudMaxOut_SelectedItemChanged
        dudMaxOut.Text = 15
        If userp.Rows.Count > 0 Then
            If Not IsDBNull(userp.Rows(0).Item("MaxStudentsToLeaveOut")) Then
                dudMaxOut.Text = userp.Rows(0).Item("MaxStudentsToLeaveOut")
            End If
        End If
        AddHandler dudMaxOut.SelectedItemChanged, AddressOf DudMaxOut_SelectedItemChanged

        Dim sqlquery2 As String = "SELECT * FROM tblExtraRooms"
        Dim result2 As Integer = -10
        tblExtraRooms_ = RunSqlAccessR(sqlquery2, result2, 0)

        SetSelect(Me)


    End Sub

End Class
