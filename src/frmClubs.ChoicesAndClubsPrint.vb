' Writes a club name picked from a menu into the student club-choices grid, either in the selected
' row or in every row, and then brings tblClubsStudents in the database in line with each row it
' touched. For each affected row it reads the four choice columns and maps their names to club ids
' through tblClubs_. It then finds the student through the AM column and Students_, issues at most
' one INSERT, UPDATE or DELETE through RunSqlAccessR, and reloads tblClubsStudents_ once at the
' end. The print path works in a fixed order: the menu handler sets the Include_ flags, the three
' in-memory tables are reloaded, and PrintAllClubsNameDescr runs only when at least one eligible
' club exists.
Imports Microsoft.Win32
Imports System.Data.OleDb

Partial Public Class frmClubs
    Inherits System.Windows.Forms.Form

    '
    '

    Private Sub AddChoice(ByVal e_ClickedItem_Text As String)

        '
        If mnuRowIndex <> -1 Then
            'clubs name
            dgvStudentClubChoices.Item(mnuColumnIndex, mnuRowIndex).Value() = e_ClickedItem_Text
            ' Slots 0 to 2 hold the ids of choices 1 to 3 and slot 3 holds the assigned club; 0
            ' means no club, so an empty cell or an unknown name leaves its slot at 0.
            Dim StudentClubChoices(3) As Integer
            '
            'clubs id
            Dim str_Clubsid As String = ""
            '
            For Each MyDataGridViewColumn As DataGridViewColumn In dgvStudentClubChoices.Columns
                ' Columns are matched by their name, not their position, so the four lookups below
                ' do not depend on column order; any other column is skipped.
                Dim strColumnName As String = MyDataGridViewColumn.Name
                '
                Select Case strColumnName
                    '
                    Case "Επιλογή 1"
                        '
                        str_Clubsid = dgvStudentClubChoices.Item(MyDataGridViewColumn.Index, mnuRowIndex).Value().ToString()
                        '
                        Dim myclub = From tc In tblClubs_ Where tc("Name") = str_Clubsid Select tc("tblClubsID")
                        ' Indexing the query result gives the first club with this name, or
                        ' Nothing when no club matches; in that case the IsNothing check leaves
                        ' the slot at 0.
                        Dim retvalue = myclub(0)
                        If Not IsNothing(retvalue) Then
                            StudentClubChoices(0) = retvalue
                        End If
                        '
                    Case "Επιλογή 2"
                        '
                        str_Clubsid = dgvStudentClubChoices.Item(MyDataGridViewColumn.Index, mnuRowIndex).Value().ToString()
                        '
                        Dim myclub = From tc In tblClubs_ Where tc("Name") = str_Clubsid Select tc("tblClubsID")
                        Dim retvalue = myclub(0)
                        If Not IsNothing(retvalue) Then
                            StudentClubChoices(1) = retvalue
                        End If
                        '
                    Case "Επιλογή 3"
                        '
                        str_Clubsid = dgvStudentClubChoices.Item(MyDataGridViewColumn.Index, mnuRowIndex).Value().ToString()
                        '
                        Dim myclub = From tc In tblClubs_ Where tc("Name") = str_Clubsid Select tc("tblClubsID")
                        Dim retvalue = myclub(0)
                        If Not IsNothing(retvalue) Then
                            StudentClubChoices(2) = retvalue
                        End If
                        '
                    Case "Όμιλος"
                        '
                        str_Clubsid = dgvStudentClubChoices.Item(MyDataGridViewColumn.Index, mnuRowIndex).Value().ToString()
                        '
                        Dim myclub = From tc In tblClubs_ Where tc("Name") = str_Clubsid Select tc("tblClubsID")
                        Dim retvalue = myclub(0)
                        If Not IsNothing(retvalue) Then
                            StudentClubChoices(3) = retvalue
                        End If
                        '
                End Select
            Next
            '
            'if Club choices are not no choices
            Dim b_NothingSelected As Boolean = True
            ' The row counts as empty only when all four slots are 0; this flag later chooses
            ' between deleting the record and saving it.
            For ind As Int32 = 0 To 3
                If StudentClubChoices(ind) <> 0 Then
                    b_NothingSelected = False
                End If
            Next
            ' The fallback applies only when the menu wrote a non-empty name into column index 4,
            ' choice 1 resolved to a club, and no club is assigned yet. The choice-1 id is then
            ' copied into the club slot and its name is shown in column 7. Example: choice 1
            ' resolves to id 12 and the club cell is empty, so slot 3 becomes 12 and the SQL below
            ' stores club = 12. Clearing a cell with empty text never triggers the copy.
            If (Not b_NothingSelected) Then
                'change correctly the club choices
                If ((StudentClubChoices(0) <> 0) And (StudentClubChoices(3) = 0) And (e_ClickedItem_Text <> "") And (mnuColumnIndex = 4)) Then
                    StudentClubChoices(3) = StudentClubChoices(0)
                    ' The reverse lookup by id gives the name for the grid, so the cell matches
                    ' the club id saved below.
                    Dim mcty3 = From tc In tblClubs_ Where tc("tblClubsID") = StudentClubChoices(3) Select tc("Name")
                    Dim retval3 = mcty3(0)
                    dgvStudentClubChoices.Item(7, mnuRowIndex).Value() = retval3
                End If
            End If
            '
            'the AM
            Dim AM As String = dgvStudentClubChoices.Item("AM", mnuRowIndex).Value()
            '
            'student id
            Dim StudentID = (From st In Students_ Where st.Item("AM") = AM Select st.Item("StudentID"))(0)
            '
            Dim students = From tcs In tblClubsStudents_ Where tcs.Item("StudentID") = StudentID

            ' Whether the student already has a record is judged from the in-memory
            ' tblClubsStudents_ copy, not from the database, so that copy has to be current when
            ' AddChoice starts.
            Dim resultExists As Boolean = students.Select(Function(tcs) tcs).Count() > 0

            Dim mysql As String = Nothing
            ' There are four outcomes. An existing record with all slots at 0 is deleted. Any
            ' other existing record is overwritten with all four ids. A new record is inserted
            ' only when something was chosen. A student with no record and no choices leaves mysql
            ' as Nothing, so no SQL runs.
            If resultExists Then
                If (b_NothingSelected) Then
                    mysql = "DELETE FROM tblClubsStudents WHERE StudentID = " & StudentID
                Else
                    ' All four columns are written every time, so a cleared choice is stored as 0
                    ' instead of keeping its old value.
                    mysql = "UPDATE tblClubsStudents SET Choice1 = " + CStr(StudentClubChoices(0)) + ", Choice2 = " + CStr(StudentClubChoices(1)) + ", Choice3 = " + CStr(StudentClubChoices(2)) + ",club = " + CStr(StudentClubChoices(3)) + " WHERE StudentID = " & StudentID
                End If
            Else
                If (Not b_NothingSelected) Then
                    mysql = "INSERT INTO tblClubsStudents (StudentID, Choice1, Choice2, Choice3, club) VALUES (" & StudentID & ", " & StudentClubChoices(0) & ", " & StudentClubChoices(1) & ", " & StudentClubChoices(2) & ", " & StudentClubChoices(3) & ")"
                End If
            End If
            If Not IsNothing(mysql) Then
                RunSqlAccessR(mysql, -10, 0)
            End If

        Else

            '
            For rowIndex As Int32 = 0 To dgvStudentClubChoices.RowCount - 1
                'clubs name
                dgvStudentClubChoices.Item(mnuColumnIndex, rowIndex).Value() = e_ClickedItem_Text
                ' With no selected row (mnuRowIndex is -1), the clicked name goes into the clicked
                ' column of every row. Each row then goes through the same lookup, fallback and
                ' save steps as in the single-row case, with one SQL statement per row.
                Dim StudentClubChoices(3) As Integer
                '
                'clubs id
                Dim str_Clubsid As String = ""
                '
                For Each MyDataGridViewColumn As DataGridViewColumn In dgvStudentClubChoices.Columns
                    Dim strColumnName As String = MyDataGridViewColumn.Name
                    '
                    Select Case strColumnName
                        '
                        Case "Επιλογή 1"
                            '
                            str_Clubsid = dgvStudentClubChoices.Item(MyDataGridViewColumn.Index, rowIndex).Value().ToString()
                            '
                            Dim myclub = From tc In tblClubs_ Where tc("Name") = str_Clubsid Select tc("tblClubsID")
                            Dim retvalue = myclub(0)
                            If Not IsNothing(retvalue) Then
                                StudentClubChoices(0) = retvalue
                            End If
                            '
                        Case "Επιλογή 2"
                            '
                            str_Clubsid = dgvStudentClubChoices.Item(MyDataGridViewColumn.Index, rowIndex).Value().ToString()
                            '
                            Dim myclub = From tc In tblClubs_ Where tc("Name") = str_Clubsid Select tc("tblClubsID")
                            Dim retvalue = myclub(0)
                            If Not IsNothing(retvalue) Then
                                StudentClubChoices(1) = retvalue
                            End If
                            '
                        Case "Επιλογή 3"
                            '
                            str_Clubsid = dgvStudentClubChoices.Item(MyDataGridViewColumn.Index, rowIndex).Value().ToString()
                            '
                            Dim myclub = From tc In tblClubs_ Where tc("Name") = str_Clubsid Select tc("tblClubsID")
                            Dim retvalue = myclub(0)
                            If Not IsNothing(retvalue) Then
                                StudentClubChoices(2) = retvalue
                            End If
                            '
                        Case "Όμιλος"
                            '
                            str_Clubsid = dgvStudentClubChoices.Item(MyDataGridViewColumn.Index, rowIndex).Value().ToString()
                            '
                            Dim myclub = From tc In tblClubs_ Where tc("Name") = str_Clubsid Select tc("tblClubsID")
                            Dim retvalue = myclub(0)
                            If Not IsNothing(retvalue) Then
                                StudentClubChoices(3) = retvalue
                            End If
                            '
                    End Select
                Next
                '
                'if Club choices are not no choices
                Dim b_NothingSelected As Boolean = True
                For ind As Int32 = 0 To 3
                    If StudentClubChoices(ind) <> 0 Then
                        b_NothingSelected = False
                    End If
                Next
                If (Not b_NothingSelected) Then
                    'change correctly the club choices
                    If ((StudentClubChoices(0) <> 0) And (StudentClubChoices(3) = 0) And (e_ClickedItem_Text <> "") And (mnuColumnIndex = 4)) Then
                        StudentClubChoices(3) = StudentClubChoices(0)
                        Dim mcty3 = From tc In tblClubs_ Where tc("tblClubsID") = StudentClubChoices(3) Select tc("Name")
                        Dim retval3 = mcty3(0)
                        ' Here the fallback club name is written to column 7 of the row being
                        ' processed by the loop.
                        dgvStudentClubChoices.Item(7, rowIndex).Value() = retval3
                    End If
                End If
                '
                'the AM
                Dim AM As String = dgvStudentClubChoices.Item("AM", rowIndex).Value()
                '
                'student id
                Dim StudentID = (From st In Students_ Where st.Item("AM") = AM Select st.Item("StudentID"))(0)
                '
                Dim students = From tcs In tblClubsStudents_ Where tcs.Item("StudentID") = StudentID

                ' Every row is checked against the tblClubsStudents_ copy as it stood before the
                ' loop; the copy is not reloaded between rows, only after the loop ends.
                Dim resultExists As Boolean = students.Select(Function(tcs) tcs).Count() > 0

                Dim mysql As String = Nothing
                If resultExists Then
                    If (b_NothingSelected) Then
                        mysql = "DELETE FROM tblClubsStudents WHERE StudentID = " & StudentID
                    Else
                        mysql = "UPDATE tblClubsStudents SET Choice1 = " + CStr(StudentClubChoices(0)) + ", Choice2 = " + CStr(StudentClubChoices(1)) + ", Choice3 = " + CStr(StudentClubChoices(2)) + ",club = " + CStr(StudentClubChoices(3)) + " WHERE StudentID = " & StudentID
                    End If
                Else
                    If (Not b_NothingSelected) Then
                        mysql = "INSERT INTO tblClubsStudents (StudentID, Choice1, Choice2, Choice3, club) VALUES (" & StudentID & ", " & StudentClubChoices(0) & ", " & StudentClubChoices(1) & ", " & StudentClubChoices(2) & ", " & StudentClubChoices(3) & ")"
                    End If
                End If
                If Not IsNothing(mysql) Then
                    RunSqlAccessR(mysql, -10, 0)
                End If
            Next
        End If
        '
        CopyTabletblClubsStudents_()

    End Sub

    ''' <summary>
    ''' Requests a printout of club descriptions only. The teacher, student-count and class flags
    ''' are cleared and only Include_Description is set before ClubsPrint runs.
    ''' </summary>
    Private Sub MsPrint_Clubs_ClubDescription_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msPrint_Clubs_ClubDescription.Click
        Include_Teachers = False
        Include_Description = True
        Include_SrudentCount = False
        Include_Class = False
        ClubsPrint()
    End Sub

    Private Sub ClubsPrint()

        ' Clubs, club teachers and club students are reloaded first, so the eligibility check
        ' below sees the current rows.
        CopyTabletblClubs_()
        CopyTabletblClubsTeachers_()
        CopyTabletblClubsStudents_()

        ' Only clubs that are enabled, visible and approved, and not locked, count here. The
        ' name-and-description projection is used only to test that at least one such club exists;
        ' it is not passed to the print routine.
        Dim clubs_ = From tc In tblClubs_
                     Where tc("Enabled") And tc("Visible") And (Not tc("Locked")) And tc("Approved")
                     Order By tc("Name")
                     Select Name = tc("Name"), Descr = tc("Descr")

        ' Count() runs the deferred query at this point, after the reloads above have finished.
        Dim countClubs As Boolean = clubs_.Count() > 0
        If countClubs Then
            PrintAllClubsNameDescr()
        Else
            ' When no eligible club exists, an information box says that no clubs were found for
            ' printing, and nothing is printed.
            MessageBox.Show("Δεν βρέθηκαν όμιλοι για εκτύπωση.", "Εκτύπωση", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End If
    End Sub

End Class
