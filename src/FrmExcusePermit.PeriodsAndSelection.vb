' Works out which timetable period a given time of day falls in, checks whether any node in a tree
' branch is checked, and refreshes the contact-details box when a student grid's selection
' changes. CalcPeriod reloads the timetable through FrmLogin.DecideOrario on every call and then
' reads FrmLogin.orario as rows of start and end times. Selection changes on either student grid
' lead to GetContactDetails, which reads the current row of dgvStudents_In_Out and hands four of
' its cells to GetDetails.
Imports System.Net.Mail

Partial Public Class FrmExcusePermit
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns the 1-based period containing tn, or the next period if tn falls in the break before
    ''' it, or 0 if no period or break matches.
    ''' </summary>
    Private Function CalcPeriod(ByVal tn As Date)
        ' The timetable is reloaded against the server's clock before each calculation, so the
        ' result follows whatever schedule DecideOrario picks for that moment.
        FrmLogin.DecideOrario(GetDateTimeFromSQLServer)
        Dim thisperiod As Integer
        ' A length of 14 means 7 rows of start and end times; any other length takes the eight-row
        ' branch below, which reads rows 0 to 7.
        If FrmLogin.orario.Length = 14 Then
            ' Comparing "HH:mm" strings works because the format is zero-padded 24-hour time, so
            ' text order matches time order, for example "09:05" < "13:40".
            Dim t As String = tn.ToString("HH:mm")
            ' Both bounds are inclusive, so a time equal to one period's end and the next period's
            ' start matches the earlier period, since the checks run in order.
            If t >= CDate(FrmLogin.orario(0, 0)).ToString("HH:mm") AndAlso t <= CDate(FrmLogin.orario(0, 1)).ToString("HH:mm") Then
                thisperiod = 1
            ElseIf t >= CDate(FrmLogin.orario(1, 0)).ToString("HH:mm") AndAlso t <= CDate(FrmLogin.orario(1, 1)).ToString("HH:mm") Then
                thisperiod = 2
            ElseIf t >= CDate(FrmLogin.orario(2, 0)).ToString("HH:mm") AndAlso t <= CDate(FrmLogin.orario(2, 1)).ToString("HH:mm") Then
                thisperiod = 3
            ElseIf t >= CDate(FrmLogin.orario(3, 0)).ToString("HH:mm") AndAlso t <= CDate(FrmLogin.orario(3, 1)).ToString("HH:mm") Then
                thisperiod = 4
            ElseIf t >= CDate(FrmLogin.orario(4, 0)).ToString("HH:mm") AndAlso t <= CDate(FrmLogin.orario(4, 1)).ToString("HH:mm") Then
                thisperiod = 5
            ElseIf t >= CDate(FrmLogin.orario(5, 0)).ToString("HH:mm") AndAlso t <= CDate(FrmLogin.orario(5, 1)).ToString("HH:mm") Then
                thisperiod = 6
            ElseIf t >= CDate(FrmLogin.orario(6, 0)).ToString("HH:mm") AndAlso t <= CDate(FrmLogin.orario(6, 1)).ToString("HH:mm") Then
                thisperiod = 7
            Else : thisperiod = 0
            End If

            ' A time in a break counts as the coming period: with period 1 at 08:15-09:00 and
            ' period 2 at 09:05-09:50, 09:02 misses every period, then falls between row 0's end
            ' and row 1's start, giving 2.
            If thisperiod = 0 Then
                Dim t1 As String = tn.ToString("HH:mm")
                If t1 >= CDate(FrmLogin.orario(0, 1)).ToString("HH:mm") AndAlso t1 <= CDate(FrmLogin.orario(1, 0)).ToString("HH:mm") Then
                    thisperiod = 2
                ElseIf t1 >= CDate(FrmLogin.orario(1, 1)).ToString("HH:mm") AndAlso t1 <= CDate(FrmLogin.orario(2, 0)).ToString("HH:mm") Then
                    thisperiod = 3
                ElseIf t1 >= CDate(FrmLogin.orario(2, 1)).ToString("HH:mm") AndAlso t1 <= CDate(FrmLogin.orario(3, 0)).ToString("HH:mm") Then
                    thisperiod = 4
                ElseIf t1 >= CDate(FrmLogin.orario(3, 1)).ToString("HH:mm") AndAlso t1 <= CDate(FrmLogin.orario(4, 0)).ToString("HH:mm") Then
                    thisperiod = 5
                ElseIf t1 >= CDate(FrmLogin.orario(4, 1)).ToString("HH:mm") AndAlso t1 <= CDate(FrmLogin.orario(5, 0)).ToString("HH:mm") Then
                    thisperiod = 6
                ElseIf t1 >= CDate(FrmLogin.orario(5, 1)).ToString("HH:mm") AndAlso t1 <= CDate(FrmLogin.orario(6, 0)).ToString("HH:mm") Then
                    thisperiod = 7
                Else : thisperiod = 0
                End If

            End If
        Else
            ' Both sides are rebuilt from "HH:mm" text, so they share the same date part and the
            ' Date comparison depends only on the time.
            Dim t = CDate(tn.ToString("HH:mm"))
            If t >= CDate(CDate(FrmLogin.orario(0, 0)).ToString("HH:mm")) AndAlso t <= CDate(CDate(FrmLogin.orario(0, 1)).ToString("HH:mm")) Then
                thisperiod = 1
            ElseIf t >= CDate(CDate(FrmLogin.orario(1, 0)).ToString("HH:mm")) AndAlso t <= CDate(CDate(FrmLogin.orario(1, 1)).ToString("HH:mm")) Then
                thisperiod = 2
            ElseIf t >= CDate(CDate(FrmLogin.orario(2, 0)).ToString("HH:mm")) AndAlso t <= CDate(CDate(FrmLogin.orario(2, 1)).ToString("HH:mm")) Then
                thisperiod = 3
            ElseIf t >= CDate(CDate(FrmLogin.orario(3, 0)).ToString("HH:mm")) AndAlso t <= CDate(CDate(FrmLogin.orario(3, 1)).ToString("HH:mm")) Then
                thisperiod = 4
            ElseIf t >= CDate(CDate(FrmLogin.orario(4, 0)).ToString("HH:mm")) AndAlso t <= CDate(CDate(FrmLogin.orario(4, 1)).ToString("HH:mm")) Then
                thisperiod = 5
            ElseIf t >= CDate(CDate(FrmLogin.orario(5, 0)).ToString("HH:mm")) AndAlso t <= CDate(CDate(FrmLogin.orario(5, 1)).ToString("HH:mm")) Then
                thisperiod = 6
            ElseIf t >= CDate(CDate(FrmLogin.orario(6, 0)).ToString("HH:mm")) AndAlso t <= CDate(CDate(FrmLogin.orario(6, 1)).ToString("HH:mm")) Then
                thisperiod = 7
            ElseIf t >= CDate(CDate(FrmLogin.orario(7, 0)).ToString("HH:mm")) AndAlso t <= CDate(CDate(FrmLogin.orario(7, 1)).ToString("HH:mm")) Then
                thisperiod = 8
            Else : thisperiod = 0
            End If

            ' Same break rule as the seven-period branch, extended to the break before period 8.
            If thisperiod = 0 Then
                Dim t1 As String = tn.ToString("HH:mm")
                If t1 >= CDate(FrmLogin.orario(0, 1)).ToString("HH:mm") AndAlso t1 <= CDate(FrmLogin.orario(1, 0)).ToString("HH:mm") Then
                    thisperiod = 2
                ElseIf t1 >= CDate(FrmLogin.orario(1, 1)).ToString("HH:mm") AndAlso t1 <= CDate(FrmLogin.orario(2, 0)).ToString("HH:mm") Then
                    thisperiod = 3
                ElseIf t1 >= CDate(FrmLogin.orario(2, 1)).ToString("HH:mm") AndAlso t1 <= CDate(FrmLogin.orario(3, 0)).ToString("HH:mm") Then
                    thisperiod = 4
                ElseIf t1 >= CDate(FrmLogin.orario(3, 1)).ToString("HH:mm") AndAlso t1 <= CDate(FrmLogin.orario(4, 0)).ToString("HH:mm") Then
                    thisperiod = 5
                ElseIf t1 >= CDate(FrmLogin.orario(4, 1)).ToString("HH:mm") AndAlso t1 <= CDate(FrmLogin.orario(5, 0)).ToString("HH:mm") Then
                    thisperiod = 6
                ElseIf t1 >= CDate(FrmLogin.orario(5, 1)).ToString("HH:mm") AndAlso t1 <= CDate(FrmLogin.orario(6, 0)).ToString("HH:mm") Then
                    thisperiod = 7
                ElseIf t1 >= CDate(FrmLogin.orario(6, 1)).ToString("HH:mm") AndAlso t1 <= CDate(FrmLogin.orario(7, 0)).ToString("HH:mm") Then
                    thisperiod = 8
                Else : thisperiod = 0
                End If

            End If
        End If
        ' 0 means tn is before the first period's start or after the last period's end.
        Return thisperiod
    End Function

    ''' <summary>
    ''' Επιστρέφει αν υπάρχει η έστω ένας κόμβος
    ''' </summary>
    ''' <param name="tv">Δέντρο</param>
    ''' <returns>Αληθής αν υπάρχει, ψευδής αν όχι</returns>
    Private Function AtLeastOneNodeChecked(ByVal tv As Windows.Forms.TreeNode)
        ' Recursively checks tv and its descendants, returning True as soon as tv or a direct
        ' child is checked. Otherwise it returns the OR of the results for each child's subtree.
        Dim goodone As Boolean = False
        Dim goodones As Boolean = False
        If tv.Checked Then
            goodones = True
            Return True
        Else
            If tv.Nodes.Count > 0 Then
                For Each n As TreeNode In tv.Nodes
                    If n.Checked Then
                        goodones = True
                        Return True
                    Else
                        ' Or does not short-circuit, so every remaining sibling subtree is still
                        ' searched after one returns True.
                        goodones = goodones Or (AtLeastOneNodeChecked(n))
                    End If
                Next
            End If
            ' An unchecked node with no children, or with no checked node below it, returns False.
            Return goodones Or goodone
        End If
    End Function

    ''' <summary>
    ''' One handler serves both student grids. The details always come from dgvStudents_In_Out,
    ''' whichever grid raised the event.
    ''' </summary>
    Private Sub DgvStudents_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvStudents.SelectionChanged, dgvStudents_In.SelectionChanged
        GetContactDetails()
    End Sub


    Private Sub GetContactDetails()
        ' The box is cleared first, so when there is no current row or no AM value it stays empty
        ' instead of showing the previous student.
        rtbContactDetails_In_Out.Clear()
        If Not IsNothing(dgvStudents_In_Out.CurrentRow) Then
            ' Only the ch_AM cell is tested for Nothing before all four cells are read.
            If Not IsNothing(dgvStudents_In_Out.CurrentRow.Cells(ch_AM).Value) Then
                Dim m_AM As String = CStr(dgvStudents_In_Out.CurrentRow.Cells(ch_AM).Value)
                Dim m_Class As String = CStr(dgvStudents_In_Out.CurrentRow.Cells(ch_stClass).Value)
                Dim m_FirstName As String = CStr(dgvStudents_In_Out.CurrentRow.Cells(ch_FirstName).Value)
                Dim m_LastName As String = CStr(dgvStudents_In_Out.CurrentRow.Cells(ch_LastName).Value)
                ' The class, first name and last name go to GetDetails along with the AM value, in
                ' that order.
                GetDetails(m_AM, m_Class, m_FirstName, m_LastName)
            End If
        End If
    End Sub
End Class
