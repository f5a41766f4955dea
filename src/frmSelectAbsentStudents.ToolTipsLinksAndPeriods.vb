' Builds the hover tooltips for the absent-students grid, works out the current teaching period
' from a clock time, and handles two link labels. Tooltip text is built each time the grid asks
' for it, from three sources in order: matching records in Activities_, then a lateness row in the
' in-memory Absence_ table, then a suspension record read from the database. The first source that
' yields text stops the later checks. All three lookups use the date in DateTimePicker1 and the
' period in lblPeriod, and the last two map the row's AM to a StudentID through Students_.
' CalcPeriod needs FrmLogin.DecideOrario to fill FrmLogin.orario before the time ranges are read.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Melvirel.MyModule
Imports System.Linq
Imports System.DirectoryServices

Partial Public Class frmSelectAbsentStudents
    Inherits System.Windows.Forms.Form


#Disable Warning IDE0051 ' Remove unused private members
    'Εμφανίζει το tooltip για τα κελία των αποουσιών που 
    Private Function SetDgvWeekToolTip()
#Enable Warning IDE0051 ' Remove unused private members
        'mouse΄s position in the cell
        Dim p = DataGridView2.PointToClient(Control.MousePosition)
        ' The cell is found from the current mouse position, hit-tested in the grid's client
        ' coordinates, not from the event arguments. An empty string comes back when the pointer
        ' is over a header, is outside the cells, or the row's ΑΜ value is DBNull.
        Dim k As DataGridView.HitTestInfo = DataGridView2.HitTest(p.X, p.Y)

        Dim tooltip As String = ""
        If k.ColumnIndex <> -1 And k.RowIndex <> -1 Then
            If Not IsDBNull(DataGridView2.Item("ΑΜ", k.RowIndex).Value) Then
                Dim AM As String = DataGridView2.Item("ΑΜ", k.RowIndex).Value
                ' This yyyy/MM/dd string is used in all three lookups: as a substring test on
                ' ActDate, as a date literal in the Absence_ filter, and as a quoted value in the
                ' database query.
                Dim AbDate As String = DateTimePicker1.Value.ToString("yyyy/MM/dd")
                ' ActDate only has to contain the date, so an activity with several ;-separated
                ' dates matches if any of them does. The period must equal one whole ;-separated
                ' entry of ActPeriod.
                Dim act = From Activity In Activities_ Where Activity.Item("ActDate").ToString.Contains(AbDate) And Activity.Item("ActPeriod").ToString.Split(";").Contains(lblPeriod.Text)
                    Select ActivityID = Activity.Item("ActivityID"), ActName = Activity.Item("ActName"), ActDesc = Activity.Item("ActDesc"), ActPeriod = Activity.Item("ActPeriod"), ActDate = Activity.Item("ActDate"), ActTmSynd = Activity.Item("ActTmSynd"), ActAM = Activity.Item("ActAM"), ActRpt = Activity.Item("ActRpt"), ActRptText = Activity.Item("ActRptText"), ActRptString = Activity.Item("ActRptString"), ActTeacherName = Activity.Item("ActTeacherName"), ActSupervisor = Activity.Item("ActSupervisor")
                Dim ListOfGroups = act.ToList
                Dim actstr As String = ""
                For Each activitity In ListOfGroups
                    actstr += "Όνομα Δραστηριότητας: " & activitity.ActName & vbNewLine
                    actstr += "Περιγραφή: " & If(activitity.ActDesc <> "", activitity.ActDesc, "Δεν υπάρχει περιγραφή") & vbNewLine
                    ' The first and last ActPeriod entries are shown as a range. For example,
                    ' "2;3;4" gives "2 - 4", and a single "3" gives "3 - 3".
                    actstr += "Περίοδος(οι): " & Split(activitity.ActPeriod, ";")(0) & " - " & Split(activitity.ActPeriod, ";")(Split(activitity.ActPeriod, ";").Length - 1) & vbNewLine
                    ' A single date is parsed with CDate and written in long form. Any ";" in
                    ' ActDate means several dates, and a fixed sentence is shown instead.
                    actstr += "Ημερομηνία: " & If(Split(activitity.ActDate, ";").Length > 1, "Η δραστηριότητα επαναλαμβάνεται σε περισσότερες απο μια ημερομηνίες", CDate(activitity.ActDate).ToString("dddd, dd MMMM yyyy")) & vbNewLine
                    actstr += "Επανάληψη: " & If(activitity.ActRptText <> "", activitity.ActRptText, "Δεν υπάρχει επανάληψη") & vbNewLine
                    actstr += "Καταχωρήθηκε από: " & activitity.ActTeacherName & vbNewLine
                    actstr += "Υπεύθυνος: " & If(activitity.ActSupervisor <> "", activitity.ActSupervisor, "Δεν έχει καταχωρηθεί υπεύθυνος") & vbNewLine
                    actstr += "=============================================================" & vbNewLine
                Next
                ' The heading is added only when at least one activity matched. An empty tooltip
                ' at this point lets the lateness and suspension checks run.
                If actstr <> "" Then tooltip += "Λαμβάνει μέρος στη δραστηριότητα:" & vbNewLine & actstr
                If tooltip = "" Then
                    Dim stu = From Student In Students_ Where Student.Item("AM") = AM
                        Select Student.Item("StudentID")
                    Dim stuID As List(Of Object) = stu.ToList
                    ' If no student has this AM, the lateness check is skipped. Otherwise the
                    ' first StudentID found is used.
                    If stuID.Count <> 0 Then
                        ' Absence_ is searched with the period one less than the label's number,
                        ' so a label of "3" queries Period = 2. The suspension query below uses
                        ' the label value unchanged.
                        Dim period As Double = Val(lblPeriod.Text) - 1
                        ' In this DataTable.Select filter the date sits between # signs as a date
                        ' literal. Rows flagged Uniform or Disturb are excluded, and only the
                        ' first match's Delay is shown.
                        Dim delrow As DataRow() = Absence_.Select(String.Format("AbDate = #{0}# AND Period = {1} AND Uniform = False AND Disturb = False AND Delay <> 0 AND StudentID = {2}", AbDate, period, stuID(0)))
                        If delrow.Length > 0 Then
                            tooltip += "Καθυστέρηση: " & delrow(0).Item("Delay").ToString
                        End If
                    End If
                End If
                ' This runs only when neither an activity nor a delay produced text, so the
                ' student is looked up by AM again.
                If tooltip = "" Then
                    Dim stu = From Student In Students_ Where Student.Item("AM") = AM
                                Select Student.Item("StudentID")
                    Dim stuID As List(Of Object) = stu.ToList
                    If stuID.Count <> 0 Then
                        ' The Absence_Delay table is queried through RunSqlAccessR with the label
                        ' period and a quoted date. Any returned row with both Suspended and
                        ' Suspended_home equal to 1 adds the suspension message.
                        Dim strsql As String = "SELECT * FROM Absence_Delay WHERE Period = " & Val(lblPeriod.Text) & " AND StudentID=" & stuID(0) & " AND AbDate='" & AbDate & "' AND Suspended=1 AND Suspended_home=1"
                        Dim newstrsql As String = strsql
                        Dim tabledelay As DataTable = RunSqlAccessR(newstrsql, -10, 0)
                        If tabledelay.Rows.Count > 0 Then
                            tooltip += "Ο μαθητής/τρια είναι αποβλημένος/η και δεν πρέπει να βρίσκεται στην τάξη."
                        End If
                    End If
                End If
            End If
        End If

        Return tooltip
    End Function

    Private Sub DataGridView2_CellToolTipTextNeeded(sender As System.Object, e As System.Windows.Forms.DataGridViewCellToolTipTextNeededEventArgs) Handles DataGridView2.CellToolTipTextNeeded
        ' The text is recomputed on every request, so it reflects Activities_, Absence_ and the
        ' database at the moment of hovering.
        e.ToolTipText = SetDgvWeekToolTip()
    End Sub


    Private Sub DataGridView2_MouseEnter(sender As Object, e As EventArgs) Handles DataGridView2.MouseEnter
        ' The grid takes focus as soon as the pointer enters it. The call is late-bound on sender,
        ' which here is DataGridView2.
        sender.Focus
    End Sub

    Private Sub LlblAdd_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llblAdd.LinkClicked
        ' AddTmSynd is set first, so it is already True when the shared link handler runs. That
        ' handler is called directly, with Nothing for both sender and event data.
        AddTmSynd = True
        Lnk_lblTmhmaSyndidaskalia_LinkClicked(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Maps a clock time to a period number using FrmLogin.orario. Row i of that array holds the
    ''' start (column 0) and end (column 1) of period i+1. The result is 0 when tn is before the
    ''' first period or after the last. No return type is declared, so the Integer comes back as
    ''' Object.
    ''' </summary>
    Private Function CalcPeriod(tn As Date)
        Dim Period As Integer
        ' DecideOrario is called with the server time on every call, so orario is refilled before
        ' any range is read.
        FrmLogin.DecideOrario(GetDateTimeFromSQLServer)
        ' A Length of 14 means 7 rows of two times, which is seven periods. Any other size is
        ' treated as eight periods and reads rows 0 to 7, so it needs at least eight rows.
        If FrmLogin.orario.Length = 14 Then
            'ΠΡΩΙΝΟ ΠΡΟΓΡΑΜΜΑ
            If tn.ToString("HH:mm") >= CDate(FrmLogin.orario(0, 0)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(0, 1)).ToString("HH:mm") Then
                Period = 1
            ElseIf tn.ToString("HH:mm") >= CDate(FrmLogin.orario(1, 0)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(1, 1)).ToString("HH:mm") Then
                Period = 2
            ElseIf tn.ToString("HH:mm") >= CDate(FrmLogin.orario(2, 0)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(2, 1)).ToString("HH:mm") Then
                Period = 3
            ElseIf tn.ToString("HH:mm") >= CDate(FrmLogin.orario(3, 0)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(3, 1)).ToString("HH:mm") Then
                Period = 4
            ElseIf tn.ToString("HH:mm") >= CDate(FrmLogin.orario(4, 0)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(4, 1)).ToString("HH:mm") Then
                Period = 5
            ElseIf tn.ToString("HH:mm") >= CDate(FrmLogin.orario(5, 0)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(5, 1)).ToString("HH:mm") Then
                Period = 6
            ElseIf tn.ToString("HH:mm") >= CDate(FrmLogin.orario(6, 0)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(6, 1)).ToString("HH:mm") Then
                Period = 7
            Else
                Period = 0
            End If

            ' This second pass handles a time that fell between two periods: from one period's end
            ' up to the next period's start counts as the later period. For example, with period 1
            ' ending 08:45 and period 2 starting 08:50, 08:47 gives 2.
            If Period = 0 Then
                'ΛΑΘΟΣ ΟΡΙΟ
                If tn.ToString("HH:mm") >= CDate(FrmLogin.orario(0, 1)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(1, 0)).ToString("HH:mm") Then
                    Period = 2
                ElseIf tn.ToString("HH:mm") >= CDate(FrmLogin.orario(1, 1)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(2, 0)).ToString("HH:mm") Then
                    Period = 3
                ElseIf tn.ToString("HH:mm") >= CDate(FrmLogin.orario(2, 1)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(3, 0)).ToString("HH:mm") Then
                    Period = 4
                ElseIf tn.ToString("HH:mm") >= CDate(FrmLogin.orario(3, 1)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(4, 0)).ToString("HH:mm") Then
                    Period = 5
                ElseIf tn.ToString("HH:mm") >= CDate(FrmLogin.orario(4, 1)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(5, 0)).ToString("HH:mm") Then
                    Period = 6
                ElseIf tn.ToString("HH:mm") >= CDate(FrmLogin.orario(5, 1)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(6, 0)).ToString("HH:mm") Then
                    Period = 7
                Else
                    Period = 0
                End If
            End If
        Else
            'ΒΡΙΣΚΩ ΣΕΙΡΑ ΟΠΟΥ ΗΜΟΥΝ
            If tn.ToString("HH:mm") >= CDate(FrmLogin.orario(0, 0)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(0, 1)).ToString("HH:mm") Then
                Period = 1
            ElseIf tn.ToString("HH:mm") >= CDate(FrmLogin.orario(1, 0)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(1, 1)).ToString("HH:mm") Then
                Period = 2
            ElseIf tn.ToString("HH:mm") >= CDate(FrmLogin.orario(2, 0)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(2, 1)).ToString("HH:mm") Then
                Period = 3
            ElseIf tn.ToString("HH:mm") >= CDate(FrmLogin.orario(3, 0)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(3, 1)).ToString("HH:mm") Then
                Period = 4
            ElseIf tn.ToString("HH:mm") >= CDate(FrmLogin.orario(4, 0)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(4, 1)).ToString("HH:mm") Then
                Period = 5
            ElseIf tn.ToString("HH:mm") >= CDate(FrmLogin.orario(5, 0)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(5, 1)).ToString("HH:mm") Then
                Period = 6
            ElseIf tn.ToString("HH:mm") >= CDate(FrmLogin.orario(6, 0)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(6, 1)).ToString("HH:mm") Then
                Period = 7
            ElseIf tn.ToString("HH:mm") >= CDate(FrmLogin.orario(7, 0)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(7, 1)).ToString("HH:mm") Then
                Period = 8
            Else
                Period = 0
            End If

            ' Gap handling as in the seven-period case, with the break before period 8 also
            ' mapped.
            If Period = 0 Then
                'ΛΑΘΟΣ ΟΡΙΟ
                If tn.ToString("HH:mm") >= CDate(FrmLogin.orario(0, 1)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(1, 0)).ToString("HH:mm") Then
                    Period = 2
                ElseIf tn.ToString("HH:mm") >= CDate(FrmLogin.orario(1, 1)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(2, 0)).ToString("HH:mm") Then
                    Period = 3
                ElseIf tn.ToString("HH:mm") >= CDate(FrmLogin.orario(2, 1)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(3, 0)).ToString("HH:mm") Then
                    Period = 4
                ElseIf tn.ToString("HH:mm") >= CDate(FrmLogin.orario(3, 1)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(4, 0)).ToString("HH:mm") Then
                    Period = 5
                ElseIf tn.ToString("HH:mm") >= CDate(FrmLogin.orario(4, 1)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(5, 0)).ToString("HH:mm") Then
                    Period = 6
                ElseIf tn.ToString("HH:mm") >= CDate(FrmLogin.orario(5, 1)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(6, 0)).ToString("HH:mm") Then
                    Period = 7
                ElseIf tn.ToString("HH:mm") >= CDate(FrmLogin.orario(6, 1)).ToString("HH:mm") AndAlso tn.ToString("HH:mm") <= CDate(FrmLogin.orario(7, 0)).ToString("HH:mm") Then
                    Period = 8
                Else
                    Period = 0
                End If
            End If
        End If

        Return Period
    End Function

    Private Sub llblCovid_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llblCovid.LinkClicked
        ' The wait cursor stays until the COVID dialog has been closed and disposed.
        Me.Cursor = Cursors.WaitCursor
        If is_Dirty = True Then
            ' Answering No skips the save and goes straight on to the dialog.
            Dim response As MsgBoxResult = MsgBox("Έχετε αλλαγές στους απόντες που δεν έχετε αποθηκεύσει." & vbNewLine & "Θέλετε να αποθηκευτούν οι αλλαγές;", MsgBoxStyle.Critical + MsgBoxStyle.YesNo, "Αποθήκευση αλλαγών")
            If response = MsgBoxResult.Yes Then
                SaveAbsents()
            End If
        End If

        Dim COVIDtest As New frmCovid_Test
        COVIDtest.ShowDialog()
        COVIDtest.Dispose()
        Me.Cursor = Cursors.Default

        ' The form's load handler is run again with Nothing arguments once the dialog has closed.
        FrmSelectAbsentStudents_Load(Nothing, Nothing)
    End Sub
End Class
