' Ranks one level's exam subjects by how many students they share with the other subjects, and
' holds settings menu handlers, a column chooser for the dgvTeacherSup grid and the setup of a
' print job. GetSortedExamsUbjects counts, for every pair of subjects, the distinct students
' attending both, then orders subjects by their total overlap, breaking ties by how many other
' subjects each overlaps with. The column chooser needs DataGridViewColumnSelector to have put the
' checked list into the popup before the right-click handler shows it, and the ItemCheck handler
' maps list items back to grid columns. PrintParalaviParadosi resets the shared paging counters
' and leaves the drawing to PrintParalaviParadosi_PrintPage.
Imports System.Drawing.Printing

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

#Region "Constants - Variables"

#End Region

    ''' <summary>
    ''' Returns an array of subject names, or Nothing when the query finds no subject.
    ''' stOtherDatesExamed is placed inside one pair of quotes in the NOT IN list, so several names
    ''' must arrive already joined in the form A','B.
    ''' </summary>
    Private Function GetSortedExamsUbjects(ByVal taxi As String, ByVal stOtherDatesExamed As String)

        Dim sqlstring As String
        ' The inner join keeps only subjects with at least one row in tblExams_Students. The level
        ' is the first character of ExamsSubjectOMP, and ordering by name fixes the index order
        ' that breaks the final ties.
        sqlstring = "SELECT DISTINCT(A.ExamsSubject) AS Μάθημα, LEFT(ExamsSubjectOMP,1) AS Τάξη, [Αρ. Μαθητών] FROM tblExams_Subjects AS A " & _
                    "JOIN (SELECT ExamsSubject, COUNT(*) AS [Αρ. Μαθητών] " & _
                            "FROM tblExams_Students GROUP BY [ExamsSubject] ) AS B " & _
                    "ON A.ExamsSubject = B.ExamsSubject " & _
                    "WHERE LEFT(ExamsSubjectOMP,1)='" & Replace(taxi, "'", "''") & "' " & _
                    " AND A.ExamsSubject NOT IN ('" & stOtherDatesExamed & "') " & _
                    "ORDER BY Τάξη, A.ExamsSubject"

        Dim dtKePS As DataTable = RunSqlAccessR(sqlstring, -10, 0)

        sqlstring = "SELECT * FROM tblExams_Subjects"

        Dim dtAllSubjects As DataTable = RunSqlAccessR(sqlstring, -10, 0)

        Dim counte As Int32
        Dim counter As Int32
        Dim LastOne As Int32
        Dim MetritisY As Int32
        Dim ipt(,) As Int32         'Ενημερμμένος πίνακας
        Dim matchedSubjectCounts() As Int32        'Πίνακας με τον αριθμό 1 εκει όπου υπάρχει εγγραφή στον κρησάβκι (στη ουσία δείχνει εκει όπου ταυτιζονται
        Dim cacb() As Int32         'Πίνακας που δείχνει την τελική σειρά (εναλλάσει συνεχώς το Α με το Β έτσι ώστε να περαστούν όλα τα μαθήματα με βάση τον αριθμό των ταυτίσεων 1 με 1)
        Dim counti As Int32
        Dim lastSubjectIndex As Int32          'Πόσα ζευγάρια έχει ο πίνακας
        Dim temp_ipt(,) As Int32    'Προσωρινός πίνακας ενημέρωσης ταυτίσεων
        Dim sa() As String
        Dim searchMatches As Boolean          'Αν είναι true ψάχνουμε για ταυτίσεις
        Dim temp_deltio() As Int32  'Προσωρινός πίνακας με τους αριθμούς όπου εντοπιστηκαν οι μέγιστες ταυτίσεις
        Dim is_temp_deltio() As Int32     'Ο αριθμοί του πίνακα deltio σύμφωνα με την αρχική σειρά
        Dim proto As Boolean

        Dim subjectNames() As String = Nothing         'Συνολικός πίνακας όλων των μαθημάτων
        ' A subject's position in subjectNames is its index in every array and matrix below.
        For Each rowSubject As DataRow In dtKePS.Rows
            If IsNothing(subjectNames) Then
                ReDim subjectNames(0)
                subjectNames(0) = rowSubject!Μάθημα
            Else
                ReDim Preserve subjectNames(subjectNames.Length)
                subjectNames(subjectNames.Length - 1) = rowSubject!Μάθημα
            End If
        Next

        GetSortedExamsUbjects = Nothing

        If Not IsNothing(subjectNames) Then

            lastSubjectIndex = subjectNames.Length - 1
            ' ipt(i, j) holds the number of distinct AM values shared by subjects i and j. It is
            ' symmetric with a zero diagonal, and ReDim zero-fills the last diagonal cell that the
            ' outer loop never reaches.
            ReDim ipt(lastSubjectIndex, lastSubjectIndex)
            For counter = 0 To lastSubjectIndex - 1
                ipt(counter, counter) = 0

                Dim omp1 = (From sq In dtAllSubjects Where sq!ExamsSubject = subjectNames(counter) Select sq!ExamsSubjectOMP).ToList()
                ' A subject's students are those whose class, or one of whose choices, matches a
                ' TmSynd group the timetable gives that subject. They are then turned into AM
                ' values.
                Dim tmimata1 = (From tt In mdCopyTablesToPublicVar.TimeTable_ Where tt!Subject = subjectNames(counter) Select tt!TmSynd).Distinct.ToList()
                Dim mathites1 = (From st In mdCopyTablesToPublicVar.Students_ Where tmimata1.Contains(st!Class) Select st!StudentID).Union( _
                                (From sc In mdCopyTablesToPublicVar.StudentChoices_ Where tmimata1.Contains(sc!Choice) Select sc!StudentID)).ToList()
                Dim am1 = (From st In mdCopyTablesToPublicVar.Students_ Where mathites1.Contains(st!StudentID) Select st!AM).Distinct.ToList()

                For counte = counter + 1 To lastSubjectIndex

                    Dim omp2 = (From sq In dtAllSubjects Where sq!ExamsSubject = subjectNames(counte) Select sq!ExamsSubjectOMP).ToList()
                    Dim tmimata2 = (From tt In mdCopyTablesToPublicVar.TimeTable_ Where tt!Subject = subjectNames(counte) Select tt!TmSynd).Distinct.ToList()
                    Dim mathites2 = (From st In mdCopyTablesToPublicVar.Students_ Where tmimata2.Contains(st!Class) Select st!StudentID).Union( _
                                    (From sc In mdCopyTablesToPublicVar.StudentChoices_ Where tmimata2.Contains(sc!Choice) Select sc!StudentID)).ToList()
                    ' Takes subject counte's students whose AM is also in am1. For example, 5 such
                    ' AMs set both ipt(i, j) and ipt(j, i) to 5.
                    Dim ypo_stud = (From st In mdCopyTablesToPublicVar.Students_ Where mathites2.Contains(st!StudentID) AndAlso am1.Contains(st!AM) Select st!AM).Distinct.ToList()

                    ipt(counter, counte) = ypo_stud.Count
                    ipt(counte, counter) = ypo_stud.Count
                Next
            Next

            ' For each subject, counti counts its nonzero overlaps and MetritisY sums them. After
            ' the swap, cacb holds the sum and matchedSubjectCounts the count. For example,
            ' overlaps 5, 0 and 3 give cacb 8 and matchedSubjectCounts 2.
            ReDim cacb(lastSubjectIndex)
            ReDim matchedSubjectCounts(lastSubjectIndex)
            For counter = 0 To lastSubjectIndex
                counti = 0
                MetritisY = 0
                For counte = 0 To lastSubjectIndex
                    If ipt(counte, counter) <> 0 Then counti += 1
                    MetritisY += ipt(counte, counter)
                Next counte
                cacb(counter) = counti
                matchedSubjectCounts(counter) = MetritisY
                'Αντιμετάθεση του πίνακα ipt(για να ενεργοποιήσυμε τον αλγόριθμο με φθίνουσα σειρά των αρ.υποψηφίων ταυτίσεων)
                matchedSubjectCounts(counter) = counti
                cacb(counter) = MetritisY
            Next

            ReDim sa(lastSubjectIndex)
            ReDim temp_ipt(lastSubjectIndex, lastSubjectIndex)
            searchMatches = True

            ' Each pass takes every subject at the current highest total, marks it -1 in cacb so
            ' later passes skip it, and appends it to sa. Totals are never negative, so each pass
            ' removes at least one subject, and the loop ends once all are -1.
            Do While searchMatches          'Ανίχνευση και αρίθμηση των ταυτίσεων που δεν έχουν ανατεθεί (ξεκινώντας από το μεγαλύτερο αριθμό)
                LastOne = cacb(0)
                For counter = 0 To cacb.Length - 1 Step 1
                    If LastOne < cacb(counter) Then LastOne = cacb(counter)
                Next counter

                temp_deltio = Nothing

                For counter = 0 To cacb.Length - 1 Step 1
                    If cacb(counter) = LastOne Then
                        If IsNothing(temp_deltio) Then
                            ReDim temp_deltio(0)
                            temp_deltio(0) = counter
                        Else
                            ReDim Preserve temp_deltio(temp_deltio.Length)
                            temp_deltio(temp_deltio.Length - 1) = counter

                        End If
                        cacb(counter) = -1

                    End If
                Next counter

                ' A lone maximum goes straight in. Ties are ordered by matchedSubjectCounts,
                ' highest first, and equal counts keep index order. For example, totals 10, 10, 4
                ' with counts 1, 2, 2 give B then A in the first pass and C in the second, so sa
                ' is B, A, C.
                If temp_deltio.Length = 1 Then  'Αν η μεγαλύτερη ταύτιση καλύπτεται από ένα μόνο ζευγάριο
                    'Πρώτα βρίσκει αν η θέση που πρέπει να μπει είναι στο ξεκινημα που υπάρχει αδειο κουτί
                    LastOne = 0
                    ' sa is filled front to back, so the first Nothing slot is the next free
                    ' position.
                    For counter = 0 To sa.Length - 1 Step 1     'Ορισμός ότι είναι κενά τα πρώτα
                        If IsNothing(sa(counter)) = True Then
                            LastOne = counter
                            Exit For
                        End If
                    Next counter
                    For counter = 0 To temp_deltio.Length - 1   'Αρίθμηση μόνο αυτού που υπάρχει
                        sa(counter + LastOne) = subjectNames(temp_deltio(counter))
                    Next counter
                Else                            '2 ή περισσότερα ζευγάρια με την μέγιστη ταύτιση
                    proto = True
                    ' Subjects outside the tie get -1 so only the tied ones compete. The inner
                    ' loop repeats until every entry is -1.
                    Dim temp_sa2(matchedSubjectCounts.Length - 1) As Int32       'Αντιγραφή του πίνακα μετάθεσης (με αρνητικούς αριθμούς στις ήδη αντικατασταθείσες)
                    For counter = 0 To matchedSubjectCounts.Length - 1 Step 1
                        If temp_deltio.Contains(counter) = True Then temp_sa2(counter) = matchedSubjectCounts(counter) Else temp_sa2(counter) = -1

                    Next counter

                    Do While proto

                        LastOne = temp_sa2(0)               'Αναζήτηση της μέγιστης ταύτισης με τους αριθμούς του πίνακα temp_deltio
                        For counter = 0 To temp_sa2.Length - 1 Step 1
                            If LastOne < temp_sa2(counter) Then LastOne = temp_sa2(counter)
                        Next counter

                        temp_deltio = Nothing

                        For counter = 0 To temp_sa2.Length - 1 Step 1   'Ανίχνευση με βάση το temp_deltio και εντολή αρίθμησης
                            If temp_sa2(counter) = LastOne Then
                                If IsNothing(temp_deltio) Then
                                    ReDim temp_deltio(0)
                                    temp_deltio(0) = counter
                                Else
                                    ReDim Preserve temp_deltio(temp_deltio.Length)
                                    temp_deltio(temp_deltio.Length - 1) = counter

                                End If
                                temp_sa2(counter) = -1

                            End If
                        Next counter

                        LastOne = 0
                        For counter = 0 To sa.Length - 1 Step 1     'Ορισμός ότι είναι κενά τα πρώτα
                            If IsNothing(sa(counter)) = True Then
                                LastOne = counter
                                Exit For
                            End If
                        Next counter
                        For counter = 0 To temp_deltio.Length - 1   'Αρίθμηση μόνο αυτού που υπάρχει
                            sa(counter + LastOne) = subjectNames(temp_deltio(counter))
                        Next counter

                        proto = False
                        For counter = 0 To temp_sa2.Length - 1 Step 1
                            If temp_sa2(counter) <> -1 Then
                                proto = True
                                Exit For
                            End If
                        Next counter

                    Loop

                End If

                searchMatches = False
                For counter = 0 To cacb.Length - 1 Step 1   'Έλεγχος αν έχει τελειώσει η αντιμετάθεση όλων των στοιχείων
                    If cacb(counter) <> -1 Then
                        searchMatches = True
                        Exit For
                    End If
                Next counter

            Loop

            ' Finds, for each sorted position, the subject's index in subjectNames by matching
            ' names. temp_ipt then holds the overlap matrix rearranged into the sorted order.
            ReDim is_temp_deltio(lastSubjectIndex)          'Κατάταξη με τη σωστή σειρά
            For counter = 0 To lastSubjectIndex Step 1
                For counte = 0 To lastSubjectIndex Step 1

                    If subjectNames(counte) = sa(counter) Then is_temp_deltio(counter) = counte

                Next counte
            Next counter

            For counter = 0 To lastSubjectIndex Step 1
                temp_ipt(counter, counter) = 0
                For counte = counter + 1 To lastSubjectIndex Step 1

                    temp_ipt(counter, counte) = ipt(is_temp_deltio(counter), is_temp_deltio(counte))
                    temp_ipt(counte, counter) = ipt(is_temp_deltio(counter), is_temp_deltio(counte))

                Next counte
            Next counter

            ' Element 0 is the subject with the largest total overlap.
            GetSortedExamsUbjects = sa

        End If


        Return GetSortedExamsUbjects

    End Function

    Private Sub MnuExams_Settings_StndsPRoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExams_Settings_StndsPRoom.Click

        ' The settings dialog is cut down to its TabPage14 page before it is shown.
        Cursor = Cursors.WaitCursor
        With FrmGeneralSettings

            ' A copy is walked, because the pages are removed inside the loop.
            For Each xx As TabPage In .TabControl1.TabPages.Cast(Of TabPage).ToList()
                ' The condition reads as (xx.Name = "TabPage14") = False, so every page except
                ' TabPage14 is removed.
                If xx.Name = "TabPage14" = False Then .TabControl1.TabPages.Remove(xx)
            Next

            .ShowDialog()
            .Dispose()


            ' Re-reads the values saved through the dialog. With no Settings row or a null value,
            ' the previous Room_Vacancies is kept.
            Dim sqlString As String = "SELECT MaxStPerRoom_Exams " & _
                                       "FROM Settings"
            Dim dtMaxStPerRoom As DataTable = RunSqlAccessR(sqlString, -10, 0)
            If dtMaxStPerRoom.Rows.Count > 0 AndAlso IsDBNull(dtMaxStPerRoom.Rows(0)!MaxStPerRoom_Exams) = False Then
                Room_Vacancies = dtMaxStPerRoom.Rows(0)!MaxStPerRoom_Exams
            End If


            ' The same rule holds for sort_mode: a missing row or null leaves it unchanged.
            sqlString = "SELECT ExamsStudentSortMode " & _
                        "FROM Settings"

            dtMaxStPerRoom = RunSqlAccessR(sqlString, -10, 0)
            If dtMaxStPerRoom.Rows.Count > 0 AndAlso IsDBNull(dtMaxStPerRoom.Rows(0)!ExamsStudentSortMode) = False Then
                sort_mode = dtMaxStPerRoom.Rows(0)!ExamsStudentSortMode
            End If

        End With

        Cursor = Cursors.Default

    End Sub

    Private Sub MnuExams_Settings_EditRooms_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExams_Settings_EditRooms.Click
        Dim mFrmAddRoom As New FrmAddRoom

        mFrmAddRoom.ShowDialog()
        mFrmAddRoom.Dispose()

    End Sub

    Private Sub CmdPrintRoomDateTeaching_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ClassName() As String = Nothing
        Dim SelectedDates() As Date = Nothing         'Επιλεγμένες ημερομηνίες
        Dim ExamsStartTime() As Date = Nothing
        Dim ExamsEndTime() As String = Nothing

        ' The four arrays start as Nothing, and printing goes ahead only if ClassName is no longer
        ' Nothing after this call.
        GetSelectedRoomsDatesTimes(ClassName, SelectedDates, ExamsStartTime, ExamsEndTime, False, False)

        If Not IsNothing(ClassName) Then   'Στην περίπτωση που δεν έχει επιλεγεί τουλάχιστον μία κλάση

            ' These are form-level flags, so they are set before PrintRoomDateProgram runs and
            ' stay set after it returns.
            PrintWithTeachers = False
            PrintWithTeaching = True

            PrintRoomDateProgram()

        End If

    End Sub

    ''' <summary>
    ''' Hosts mCheckedListBox inside mPopup. Zero padding and AutoSize off make the host take the
    ''' size the right-click handler gives the list.
    ''' </summary>
    Private Sub DataGridViewColumnSelector()

        mCheckedListBox.CheckOnClick = True
        AddHandler mCheckedListBox.ItemCheck, AddressOf MCheckedListBox_ItemCheck

        Dim host As New ToolStripControlHost(mCheckedListBox)
        With host
            .Padding = Padding.Empty
            .Margin = Padding.Empty
            .AutoSize = False
        End With

        mPopup.Padding = Padding.Empty
        mPopup.Items.Add(host)

    End Sub

    Private Sub DgvTeacherSup_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvTeacherSup.CellMouseClick

        ' Only a right click on the top-left header cell, where row and column are both -1, opens
        ' the chooser.
        If e.Button = Windows.Forms.MouseButtons.Right And _
            e.RowIndex = -1 And _
            e.ColumnIndex = -1 Then

            mCheckedListBox.Items.Clear()
            ' Item 0 is "Όλα", and item i + 1 stands for column i. "Όλα" starts checked only when
            ' every column is visible.
            mCheckedListBox.Items.Add("Όλα", True)
            Dim IsChecked As Boolean = True
            For Each column As DataGridViewColumn In dgvTeacherSup.Columns
                mCheckedListBox.Items.Add(column.HeaderText, column.Visible)
                IsChecked = IsChecked And column.Visible
            Next
            mCheckedListBox.SetItemChecked(0, IsChecked)

            ' 16 pixels per item plus 7. For example, 12 columns make 13 items and a height of
            ' 215.
            Dim height As Int32 = mCheckedListBox.Items.Count * 16 + 7
            mCheckedListBox.Height = height
            mCheckedListBox.Width = 200

            mPopup.Show(dgvTeacherSup.PointToScreen(New Point(e.X, e.Y)))

        End If

    End Sub

    ''' <summary>
    ''' ItemCheck fires before the state changes, so e.NewValue is the new state. Item k controls
    ''' column k - 1, but only items from 10 up act, so columns 0 to 8 are never hidden here. "Όλα"
    ''' acts only while it is the selected item. It sets columns from index 10 up and ticks their
    ''' items, and each SetItemChecked raises this handler again, which sets the same column through
    ''' its last statement.
    ''' </summary>
    Private Sub MCheckedListBox_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs)

        If e.Index = 0 And
           sender.SelectedItem = "Όλα" Then
            For Each column As DataGridViewColumn In dgvTeacherSup.Columns
                If column.Index >= 10 Then
                    column.Visible = (e.NewValue = CheckState.Checked)

                    mCheckedListBox.SetItemChecked(column.Index + 1, e.NewValue = CheckState.Checked)
                End If

            Next
        End If
        If e.Index >= 10 Then dgvTeacherSup.Columns(e.Index - 1).Visible = (e.NewValue = CheckState.Checked)

    End Sub

    '**************************************************************
    '                  PRINT PARALAVI PARADOSI                    *
    '**************************************************************
    Public Sub PrintParalaviParadosi()
        ' Paging counters are reset so each job starts at page 1 and the first record.
        PageNo = 1
        LastRec = 0
        LastRec2 = 0
        LastRec3 = 0
        LastRec4 = 0
        AA2_Count = 0
        LastRoomRec = 0

        Dim doc As New System.Drawing.Printing.PrintDocument
        AddHandler doc.PrintPage, AddressOf PrintParalaviParadosi_PrintPage
        ' Also reset at the start of each rendering, so printing from the preview starts again
        ' at the first page and record.
        AddHandler doc.BeginPrint, AddressOf ResetReportCounters

        'Default page: A4
        Dim pd As New PrintDialog()

        'Landscape or Portrait printing
        If ParalaviEpitropi = True Then
            ' ParalaviEpitropi True prints portrait. Otherwise the page is landscape.
            doc.DefaultPageSettings.Landscape = False
        Else
            doc.DefaultPageSettings.Landscape = True
        End If

        Dim counter As Int32
        ' Takes the printer's first A4 entry. With none, the printer's default paper stays.
        For counter = 0 To doc.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If doc.DefaultPageSettings.PrinterSettings.PaperSizes(counter).Kind = Drawing.Printing.PaperKind.A4 Then
                doc.DefaultPageSettings.PaperSize = doc.DefaultPageSettings.PrinterSettings.PaperSizes(counter)
                Exit For
            End If
        Next

        doc.DefaultPageSettings.Margins.Left = 54
        doc.DefaultPageSettings.Margins.Right = 54
        doc.DefaultPageSettings.Margins.Top = 50
        doc.DefaultPageSettings.Margins.Bottom = 40

        pd.Document = doc

        Dim results As Windows.Forms.DialogResult
        results = pd.ShowDialog()
        ' The dialog is disposed at once, because its result is already held in results and doc
        ' stays usable.
        pd.Dispose()

        ' Any result other than OK, Cancel included, opens a preview of the same document instead
        ' of printing.
        If results = Windows.Forms.DialogResult.OK Then

            doc.Print()
        Else         'If user goes for preview
            Dim ppvw As New PrintPreviewDialog
            ppvw.Document = doc
            ppvw.ShowDialog()
            ppvw.Dispose()

        End If

    End Sub


End Class
