' Colours the class and student grids by delay status, and in one mode the subjects grid too.
' Green means nothing is pending, red marks students with delays, orange marks delays that need no
' penalty, and extra colours flag special cells. AddColoursToClasses colours one cell per class
' row from the lists that LoadAMsWithDelays and LoadAMsWithDelaysThatNeedNothing return for that
' class. AddColoursToStudents colours whole student rows for the class selected in dgvClasses, so
' that selection should be made first. PunishDependingOnMinutesCount picks between two rule sets,
' and later passes overwrite earlier colours, so the order of the passes decides the final colour.
Imports System.Collections

Partial Public Class FrmAbsence_Delay
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region

#Region "Drawing"

    ''' <summary>
    ''' Only the "Τμήμα" cell of each class row is coloured; the wait cursor covers the list loads,
    ''' which run again for every row.
    ''' </summary>
    Private Sub AddColoursToClasses()

        Cursor = Cursors.WaitCursor
        If PunishDependingOnMinutesCount Then
            For Each row As DataGridViewRow In dgvClasses.Rows
                Dim TMHMA As String = CStr(row.Cells("Τμήμα").Value)
                row.Cells("Τμήμα").Style.BackColor = Color.Green '  first make it green

                ' A non-empty delay list turns the class red; Nothing or an empty list leaves it
                ' green.
                Dim amsList = LoadAMsWithDelays(TMHMA)
                If Not IsNothing(amsList) AndAlso amsList.Count > 0 Then row.Cells("Τμήμα").Style.BackColor = Color.Red
                'if all of class have minutes remove color
                Dim ListNoNeedTogivePunishment = LoadAMsWithDelaysThatNeedNothing(TMHMA)
                ' In this mode orange means every student with delays needs no penalty: the lists
                ' must be non-empty, of equal length and hold the same students.
                If Not IsNothing(amsList) AndAlso Not IsNothing(ListNoNeedTogivePunishment) AndAlso amsList.Count > 0 AndAlso amsList.Count = ListNoNeedTogivePunishment.Count AndAlso AllIn(amsList, ListNoNeedTogivePunishment) Then row.Cells("Τμήμα").Style.BackColor = Color.Orange
            Next
        Else
            ' In this mode orange is weaker: one student needing nothing is enough, but only if
            ' the class has not already turned red.
            For Each row As DataGridViewRow In dgvClasses.Rows
                Dim TMHMA As String = CStr(row.Cells("Τμήμα").Value)
                row.Cells("Τμήμα").Style.BackColor = Color.Green '  first make it green

                Dim amsList = LoadAMsWithDelays(TMHMA)
                If Not IsNothing(amsList) AndAlso amsList.Count > 0 Then row.Cells("Τμήμα").Style.BackColor = Color.Red
                'if all of class have minutes remove color
                amsList = LoadAMsWithDelaysThatNeedNothing(TMHMA)
                ' The Green test keeps red classes red. For example, delays {5} with no-need {7}
                ' leaves the cell red, while no delays with no-need {7} gives orange.
                If Not IsNothing(amsList) AndAlso LoadAMsWithDelaysThatNeedNothing(TMHMA).Count > 0 AndAlso row.Cells("Τμήμα").Style.BackColor = Color.Green Then row.Cells("Τμήμα").Style.BackColor = Color.Orange
            Next
        End If
        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Colours every cell of each student row in dgvStudents for the class currently selected in
    ''' dgvClasses; with no current class row the grid stays all green.
    ''' </summary>
    Private Sub AddColoursToStudents()

        Cursor = Cursors.WaitCursor

        ' Both branches run the same green, red and orange passes; they differ only in their last
        ' pass, which is violet "ofID" cells here and the subjects grid in the other branch.
        If PunishDependingOnMinutesCount Then
            For Each row As DataGridViewRow In dgvStudents.Rows
                For Each cell As DataGridViewCell In row.Cells
                    cell.Style.BackColor = Color.Green
                Next
            Next


            ' Red marks students whose "ΑΜ" value appears in the selected class's delay list.
            If Not IsNothing(dgvClasses.CurrentRow) Then
                Dim TMHMA As String = CStr(dgvClasses.CurrentRow.Cells("Τμήμα").Value)
                Dim amsList = LoadAMsWithDelays(TMHMA)
                For Each row As DataGridViewRow In dgvStudents.Rows
                    If Not IsNothing(amsList) Then
                        Dim ISin As Boolean = False
                        For Each AM As Object In amsList
                            ' Comparing Object to Object with = uses VB's late-bound comparison,
                            ' so list entries and the cell value are matched by value, not by
                            ' reference.
                            If AM = row.Cells("ΑΜ").Value Then
                                ISin = True
                                Exit For
                            End If
                        Next
                        If ISin Then
                            For Each cell As DataGridViewCell In row.Cells
                                cell.Style.BackColor = Color.Red
                            Next
                        End If
                    End If
                Next
            End If

            'remove color if all their minutes have been punished
            If Not IsNothing(dgvClasses.CurrentRow) Then
                Dim TMHMA As String = CStr(dgvClasses.CurrentRow.Cells("Τμήμα").Value)

                ' This pass runs after the red one, so a student found in both lists ends up
                ' orange.
                Dim amsList = LoadAMsWithDelaysThatNeedNothing(TMHMA)

                For Each row As DataGridViewRow In dgvStudents.Rows

                    If Not IsNothing(amsList) Then
                        Dim ISin As Boolean = False
                        For Each AM As Object In amsList
                            If AM = row.Cells("ΑΜ").Value Then
                                ISin = True
                                Exit For
                            End If
                        Next
                        If ISin Then
                            For Each cell As DataGridViewCell In row.Cells
                                cell.Style.BackColor = Color.Orange
                            Next
                        End If
                    End If
                Next
            End If

            ' Runs last, so any cell whose text contains "ofID" shows violet over every earlier
            ' colour.
            For Each row As DataGridViewRow In dgvStudents.Rows
                For Each cell As DataGridViewCell In row.Cells
                    If cell.Value.ToString().Contains("ofID") Then cell.Style.BackColor = Color.Violet
                Next
            Next

        Else

            For Each row As DataGridViewRow In dgvStudents.Rows
                For Each cell As DataGridViewCell In row.Cells
                    cell.Style.BackColor = Color.Green
                Next
            Next


            If Not IsNothing(dgvClasses.CurrentRow) Then
                Dim TMHMA As String = CStr(dgvClasses.CurrentRow.Cells("Τμήμα").Value)
                Dim amsList = LoadAMsWithDelays(TMHMA)
                For Each row As DataGridViewRow In dgvStudents.Rows
                    If Not IsNothing(amsList) Then
                        Dim ISin As Boolean = False
                        For Each AM As Object In amsList
                            If AM = row.Cells("ΑΜ").Value Then
                                ISin = True
                                Exit For
                            End If
                        Next
                        If ISin Then
                            For Each cell As DataGridViewCell In row.Cells
                                cell.Style.BackColor = Color.Red
                            Next
                        End If
                    End If
                Next
            End If

            'remove color if all their minutes have been punished
            If Not IsNothing(dgvClasses.CurrentRow) Then
                Dim TMHMA As String = CStr(dgvClasses.CurrentRow.Cells("Τμήμα").Value)

                Dim amsList = LoadAMsWithDelaysThatNeedNothing(TMHMA)

                For Each row As DataGridViewRow In dgvStudents.Rows

                    If Not IsNothing(amsList) Then
                        Dim ISin As Boolean = False
                        For Each AM As Object In amsList
                            If AM = row.Cells("ΑΜ").Value Then
                                ISin = True
                                Exit For
                            End If
                        Next
                        If ISin Then
                            For Each cell As DataGridViewCell In row.Cells
                                cell.Style.BackColor = Color.Orange
                            Next
                        End If
                    End If
                Next
            End If

            ' The subjects grid is only coloured in this mode, and every row starts green.
            For Each row As DataGridViewRow In dgvSubjects.Rows
                For Each cell As DataGridViewCell In row.Cells
                    cell.Style.BackColor = Color.Green
                Next
            Next

            For Each row As DataGridViewRow In dgvSubjects.Rows
                ' "Α.Π." is tested before "Α.Κ.": a positive value gives red and a negative one
                ' blue-violet. Only a zero "Α.Π." lets a positive "Α.Κ." give orange, so Α.Π. 0
                ' with Α.Κ. 2 gives orange, while Α.Π. 1 with Α.Κ. 2 gives red.
                If row.Cells("Α.Π.").Value > 0 Then
                    For Each cell As DataGridViewCell In row.Cells
                        cell.Style.BackColor = Color.Red
                    Next
                ElseIf row.Cells("Α.Π.").Value < 0 Then
                    For Each cell As DataGridViewCell In row.Cells
                        cell.Style.BackColor = Color.BlueViolet
                    Next
                ElseIf row.Cells("Α.Κ.").Value > 0 Then
                    For Each cell As DataGridViewCell In row.Cells
                        cell.Style.BackColor = Color.Orange
                    Next
                End If
            Next

        End If

        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Returns True when every element of items equals some element of pool, found by a nested
    ''' linear search. Multiplicity is ignored, and an empty items gives True, which is why the
    ''' caller also checks that the list is non-empty and that both counts match.
    ''' </summary>
    Private Function AllIn(items As IEnumerable, pool As IEnumerable) As Boolean
        For Each item As Object In items
            Dim found As Boolean = False
            For Each other As Object In pool
                If item = other Then
                    found = True
                    Exit For
                End If
            Next
            ' One missing item ends the search; for example, items {5, 8} against pool {7, 5}
            ' fails at 8.
            If Not found Then Return False
        Next
        ' Reached only when every item found a match, e.g. items {5, 7} against pool {7, 5}.
        Return True
    End Function

#End Region

End Class
