' The button toggles the student grid between its normal layout and a widened one that shows tests
' over a chosen number of days. cmdShowWeek.Tag holds which layout is active, and cmdsp, dgvsp and
' dgvw keep the original geometry so the next click can restore it. Widening loads the user's
' saved day count, defaulting to 8, then runs FindPrevAndAfterTests and
' SetColoursToStudentsWhoHaveTest. Changing the day count saves it to tblUserPreferences and
' refreshes the same way, while changing the period combo only recolours.
Imports System.Data.OleDb
Imports System.Windows.Forms.DataGridViewCellStyle

Partial Public Class frmDeclareTest
    Inherits System.Windows.Forms.Form

    Private Sub cmdShowWeek_Click(sender As Object, e As EventArgs) Handles cmdShowWeek.Click
        Cursor = Cursors.WaitCursor
        If dgvStudents.RowCount > 0 Then
            ' Tag 0 means the normal layout, so this click widens the grid; the else branch
            ' narrows it back.
            If cmdShowWeek.Tag = 0 Then
                'change the button `s position
                cmdsp = cmdShowWeek.Left
                cmdShowWeek.Left = dgvClassesITeach.Left
                ' The original left and width are stored before being overwritten, because the
                ' restore branch reads them back from these fields.
                dgvsp = dgvStudents.Left
                dgvw = dgvStudents.Width
                ' The width grows by as much as the left edge moves, so the right edge stays put:
                ' with left 300, width 500 and a new left of 20, the width becomes 780 and the
                ' right edge stays at 800.
                dgvStudents.Width = dgvw + dgvsp - dgvClassesITeach.Left
                dgvStudents.Left = dgvClassesITeach.Left
                cmdShowWeek.Text = ">>" & vbCrLf & "Λ" & vbCrLf & "ι" & vbCrLf & "γ" & vbCrLf & "ό" & vbCrLf & "τ" & vbCrLf & "ε" & vbCrLf & "ρ" & vbCrLf & "α" & vbCrLf & ">>"
                cmdShowWeek.Tag = 1
                Label10.Visible = True
                Label9.Visible = True
                cbNumberOfDaysToShowTestsFor.Visible = True
                dgvStudentTests.Visible = False


                Dim sSQL As String = "SELECT NumberOfDaysToShowTestsFor FROM tblUserPreferences WHERE UserID ='" & CurrentUserID & "'"
                Dim Data_Table As DataTable = RunSqlAccessR(sSQL, -10, 0)
                ' The handler is detached while the text is set, so loading the default or the
                ' saved value cannot run the save-and-refresh handler; it is reattached once the
                ' value is settled.
                RemoveHandler cbNumberOfDaysToShowTestsFor.SelectedIndexChanged, AddressOf cbNumberOfDaysToShowTestsFor_SelectedIndexChanged
                ' 8 is used when the user has no preference row or the stored value is NULL.
                cbNumberOfDaysToShowTestsFor.Text = 8
                If Data_Table.Rows.Count > 0 Then
                    If Not IsDBNull(Data_Table.Rows(0).Item("NumberOfDaysToShowTestsFor")) Then
                        cbNumberOfDaysToShowTestsFor.Text = Data_Table.Rows(0).Item("NumberOfDaysToShowTestsFor")
                    End If
                End If
                AddHandler cbNumberOfDaysToShowTestsFor.SelectedIndexChanged, AddressOf cbNumberOfDaysToShowTestsFor_SelectedIndexChanged
                FindPrevAndAfterTests()
                SetColoursToStudentsWhoHaveTest()
            Else
                'change the button's position
                cmdShowWeek.Left = cmdsp
                dgvStudents.Left = dgvsp
                dgvStudents.Width = dgvw
                cmdShowWeek.Text = "<<" & vbCrLf & "Π" & vbCrLf & "ε" & vbCrLf & "ρ" & vbCrLf & "ι" & vbCrLf & "σ" & vbCrLf & "σ" & vbCrLf & "ό" & vbCrLf & "τ" & vbCrLf & "ε" & vbCrLf & "ρ" & vbCrLf & "α" & vbCrLf & "<<"
                cmdShowWeek.Tag = 0
                Label10.Visible = False
                Label9.Visible = False
                cbNumberOfDaysToShowTestsFor.Visible = False
                dgvStudentTests.Visible = True

                ' Only the first four columns of the bound DataTable are kept before recolouring.
                RemoveExtraColumnsFromdgvStudents()

                SetColoursToStudentsWhoHaveTest()
            End If
        Else

            MsgBox("Δεν υπάρχουν μαθητές. Η λειτουργία αυτή δεν μπορεί να εκτελεστεί", MsgBoxStyle.Information, "Δεν υπάρχουν μαθητές")
        End If
        Cursor = Cursors.Default
    End Sub
    Private Sub RemoveExtraColumnsFromdgvStudents()
        Dim dt As DataTable = CType(dgvStudents.DataSource, DataTable)
        If Not IsNothing(dt) Then
            ' Each removal at index 4 shifts the next column into that slot, so seven columns take
            ' three removals; a null data source is skipped.
            While dt.Columns.Count > 4
                dt.Columns.RemoveAt(4)
            End While
        End If
    End Sub
    Private Sub cbNumberOfDaysToShowTestsFor_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbNumberOfDaysToShowTestsFor.SelectedIndexChanged
        Dim sSQL As String = "SELECT count(*) AS Count FROM tblUserPreferences WHERE UserID ='" & CurrentUserID & "'"
        Dim Data_Table As DataTable = RunSqlAccessR(sSQL, -10, 0)
        ' A count query returns a single row, and 0 means the user has no preference row yet, so
        ' one is inserted.
        If Data_Table.Rows(0).Item("Count") = 0 Then
            sSQL = "INSERT INTO tblUserPreferences ( " &
                           "UserID, NumberOfDaysToShowTestsFor" &
                          ") VALUES (" &
                           CurrentUserID & ", " &
                           CInt(Val(cbNumberOfDaysToShowTestsFor.Text)) & ");"
            RunSqlAccessR(sSQL, -10, 0)
        Else
            sSQL = "UPDATE tblUserPreferences SET " &
                           "NumberOfDaysToShowTestsFor = " & CInt(Val(cbNumberOfDaysToShowTestsFor.Text)) &
                           " WHERE (UserID=" & CurrentUserID & ");"
            RunSqlAccessR(sSQL, -10, 0)

        End If
        FindPrevAndAfterTests()
        SetColoursToStudentsWhoHaveTest()
    End Sub

    ''' <summary>
    ''' This only recolours rows and does not recompute the tests.
    ''' </summary>
    Private Sub cbAllOrAvailableDatesPeriod_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbAllOrAvailableDatesPeriod.SelectedIndexChanged
        SetColoursToStudentsWhoHaveTest()
    End Sub

End Class
