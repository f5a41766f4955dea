' Lists either students or teachers in one grid and edits them, with a pair of radio buttons
' choosing which list and which controls are shown. In student mode the grid is filled from the
' in-memory Students_ table, and each selection change reads that student's photo and label text
' from the database. Student add, update, delete and photo import write to the database, then call
' CopyTableStudents_ and rebuild the grid. In teacher mode the grid joins Teachers_ with
' tblUsers_, and leaving an edited cell writes the row to both database tables and to the
' in-memory rows. Each of the two database helpers defined here shows a message and ends the
' application on any error.
Imports System.IO
Imports System.Data.SqlClient
Public Class frmStudents
    ''' <summary>
    ''' Builds a fresh DataTable from Students_, sorted by last name, and binds it to the grid, so
    ''' the grid never edits Students_ directly. It also fills the class and OMP pick lists from the
    ''' distinct values in Students_. CmdDelete and CmdAdd call it again after changing the
    ''' database.
    ''' </summary>
    Private Sub LoadStudents()
        'Όταν ο χειριστής επιλέξει το Radio Button μαθητών
        Dim dt = From Students In Students_ Order By Students("LastName") _
            Select StudentID = Students("StudentID"), AM = Students("AM"), LastName = Students("LastName"), FirstName = Students("FirstName"), Guardian = Students("Guardian"), [Class] = Students("Class"), OMP = Students("OMP")

        ' Fixed columns with explicit types let other handlers look cells up by name, for example
        ' "StudentID" for photo queries and "AM" for deletes and row matching.
        Dim table As New DataTable()
        table.Columns.Add("StudentID", Type.GetType("System.Int32"))
        table.Columns.Add("AM", Type.GetType("System.String"))
        table.Columns.Add("LastName", Type.GetType("System.String"))
        table.Columns.Add("FirstName", Type.GetType("System.String"))
        table.Columns.Add("Guardian", Type.GetType("System.String"))
        table.Columns.Add("Class", Type.GetType("System.String"))
        table.Columns.Add("OMP", Type.GetType("System.String"))
        For Each item In dt
            Dim rowData As DataRow = table.NewRow()
            rowData("StudentID") = item.StudentID
            rowData("AM") = item.AM
            rowData("LastName") = item.LastName
            rowData("FirstName") = item.FirstName
            rowData("Guardian") = item.Guardian
            rowData("Class") = item.Class
            rowData("OMP") = item.OMP
            table.Rows.Add(rowData)
        Next
        DataGridView1.DataSource = table

        ' Distinct is applied after sorting, so each class appears once in the list, in sorted
        ' order.
        Dim dtClass = ( _
            From Students In Students_ Order By Students("Class") _
            Select Students("Class")).Distinct.ToList
        With cbClass
            .DataSource = dtClass
            .DisplayMember = "Class"
        End With

        ' Sorting on the string form of OMP gives one ordering for the key whatever the stored
        ' values are.
        Dim dtOMP = ( _
            From Students In Students_ Order By Students("OMP").ToString _
            Select Students("OMP")).Distinct.ToList
        With cbOMP
            .DataSource = dtOMP
            .DisplayMember = "OMP"
        End With
    End Sub
    ''' <summary>
    ''' The Join is an inner join on PMP = userPMP, so a teacher with no matching tblUsers_ row is
    ''' left out of the grid. For the same reason, a teacher with two matching user rows shows
    ''' twice.
    ''' </summary>
    Private Sub LoadTeachers()
        'Όταν ο χειριστής επιλέξει το Radio Button καθηγητών
        Dim dt = From Teachers In Teachers_ _
            Join u In tblUsers_ On Teachers("PMP") Equals u("userPMP") _
            Order By Teachers("FullName") _
            Select TeacherID = Teachers("TeacherID"), PMP = Teachers("PMP"), FullName = Teachers("FullName"), TeMobile = u("TeMobile"), userEmail = u("userEmail"), YPPANemail = u("YPPANemail")
        Dim table As New DataTable()
        table.Columns.Add("TeacherID", Type.GetType("System.Int32"))
        table.Columns.Add("PMP", Type.GetType("System.String"))
        table.Columns.Add("FullName", Type.GetType("System.String"))
        table.Columns.Add("TeMobile", Type.GetType("System.String"))
        table.Columns.Add("userEmail", Type.GetType("System.String"))
        table.Columns.Add("YPPANemail", Type.GetType("System.String"))
        For Each item In dt
            Dim rowData As DataRow = table.NewRow()
            rowData("TeacherID") = item.TeacherID
            rowData("PMP") = item.PMP
            rowData("FullName") = item.FullName
            rowData("TeMobile") = item.TeMobile
            rowData("userEmail") = item.userEmail
            rowData("YPPANemail") = item.YPPANemail
            table.Rows.Add(rowData)
        Next
        DataGridView1.DataSource = table
        ' The column width setting is applied only here, so it stays in effect after switching
        ' back to students.
        DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
    End Sub
    ''' <summary>
    ''' This handler runs both when the button is checked and when it is unchecked. The unchecked
    ''' case clears the grid, and the other button's handler then fills it.
    ''' </summary>
    Private Sub RbStudents_CheckedChanged(sender As Object, e As EventArgs) Handles rbStudents.CheckedChanged
        If rbStudents.Checked Then
            'Ο χειριστής επέλεξε τα κουτάκια για τους μαθητές, γέμισε το DataGridView με μαθητές
            LoadStudents()
            ' Student rows are view-only in the grid; students are changed through the text boxes
            ' and CmdAdd instead.
            For Each column As DataGridViewColumn In DataGridView1.Columns
                column.ReadOnly = True
            Next
            pbStudentImage.Visible = True
            cmdAddPicture.Visible = True
            cmdDeletePicture.Visible = True
            cmdAddPictureBulk.Visible = True
            cmdDeletePictureAll.Visible = True
            lblStudent.Visible = True
            cmdDelete.Visible = True
            CmdAdd.Visible = True
            Label1.Visible = True
            Label2.Visible = True
            Label3.Visible = True
            Label4.Visible = True
            Label5.Visible = True
            txtAM.Visible = True
            txtLastName.Visible = True
            txtFirstName.Visible = True
            cbClass.Visible = True
            cbOMP.Visible = True
        Else
            ' Unbinding here means a stale table from the other mode is never left under the wrong
            ' controls.
            DataGridView1.DataSource = Nothing
        End If
    End Sub
    Private Sub RbTeachers_CheckedChanged(sender As Object, e As EventArgs) Handles rbTeachers.CheckedChanged
        If rbTeachers.Checked Then
            'Ο χειριστής επέλεξε τα κουτάκια για τους καθηγητές, γέμισε το DataGridView με καθηγητές
            LoadTeachers()
            ' Making every column read-only and then reopening four of them keeps TeacherID and
            ' FullName fixed. TeacherID is the key the cell-leave handler uses to save the row.
            DataGridView1.EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
            For Each column As DataGridViewColumn In DataGridView1.Columns
                column.ReadOnly = True
            Next
            DataGridView1.Columns("PMP").ReadOnly = False
            DataGridView1.Columns("TeMobile").ReadOnly = False
            DataGridView1.Columns("userEmail").ReadOnly = False
            DataGridView1.Columns("YPPANemail").ReadOnly = False
            ' This hides every student-only control, which is the reverse of the student branch
            ' and of FrmStudents_Load.
            pbStudentImage.Visible = False
            cmdAddPicture.Visible = False
            cmdDeletePicture.Visible = False
            cmdAddPictureBulk.Visible = False
            cmdDeletePictureAll.Visible = False
            lblStudent.Visible = False
            cmdDelete.Visible = False
            CmdAdd.Visible = False
            Label1.Visible = False
            Label2.Visible = False
            Label3.Visible = False
            Label4.Visible = False
            Label5.Visible = False
            txtAM.Visible = False
            txtLastName.Visible = False
            txtFirstName.Visible = False
            cbClass.Visible = False
            cbOMP.Visible = False
        Else
            DataGridView1.DataSource = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Moving focus off the grid before the form goes away lets an edit still open in a cell end
    ''' through the grid's leave handling.
    ''' </summary>
    Private Sub FrmStudents_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        cmdExit.Focus()
    End Sub
    Private Sub CmdExit_Click(sender As Object, e As EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub
    Private Sub DataGridView1_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellLeave
        'Αποθηκεύει στο Access τα στοιχεία που εισάγει ο χρήστης στο DataGridView (μόνο για καθηγητές)
        ' Mono's grid never reports the row dirty outside virtual mode; there a typed value shows as
        ' the Proposed version it gives the bound row until the row is left.
        If DataGridView1.IsCurrentRowDirty OrElse CType(DataGridView1.CurrentRow.DataBoundItem, DataRowView).Row.HasVersion(DataRowVersion.Proposed) Then
            ' Validate commits the focused control's pending value before the cells are read. The
            ' quote-doubled PMP and TeMobile below are only used inside SQL string literals.
            Me.Validate()
            Dim PMP = Replace(DataGridView1.CurrentRow.Cells("PMP").Value & "", "'", "''")
            Dim TeMobile = Replace(DataGridView1.CurrentRow.Cells("TeMobile").Value & "", "'", "''")
            ' Only PMP is saved to Teachers here; FullName stays read-only in the grid, and the
            ' other editable columns live in tblUsers.
            Dim SQL = "UPDATE Teachers SET PMP='" & PMP & _
                "' WHERE TeacherID=" & DataGridView1.CurrentRow.Cells("TeacherID").Value & ";"
            RunSqlAccessR(SQL, -10, 0)

            'Αποθηκεύει στο Access τα τοπικά Table
            Dim expression = "TeacherID = " & DataGridView1.CurrentRow.Cells("TeacherID").Value
            Dim foundRows As DataRow()
            Dim row As DataRow
            ' OldPMP starts as the new grid value, and it is then replaced by the PMP of the
            ' matching Teachers_ row before that row is overwritten. If no cached row matches,
            ' OldPMP equals the new value and the rename below changes nothing.
            foundRows = Teachers_.Select(expression)
            Dim OldPMP As String = DataGridView1.CurrentRow.Cells("PMP").Value & ""
            For Each row In foundRows
                OldPMP = row("PMP") & ""
                row("PMP") = DataGridView1.CurrentRow.Cells("PMP").Value
            Next
            ' The rename must run before the TeMobile and email updates, because they find the
            ' user row by the new PMP. Example: PMP edited from 100 to 200 moves userPMP 100 to
            ' 200, and the TeMobile update WHERE userPMP='200' then hits that row.
            SQL = "UPDATE tblUsers SET userPMP=@p0 WHERE userPMP=@p1"
            RunSqlParameters(SQL, DataGridView1.CurrentRow.Cells("PMP").Value & "", OldPMP)

            SQL = "UPDATE tblUsers SET TeMobile='" & TeMobile & _
                "' WHERE userPMP='" & PMP & "';"
            RunSqlAccessR(SQL, -10, 0)

            'Αποθηκεύει στο Access τα τοπικά Table
            Dim Mail = DataGridView1.CurrentRow.Cells("userEmail").Value.ToString
            Mail = Mail.Trim
            Mail = Mail.Replace("'", "")
            Mail = Mail.Replace(Chr(34), "")
            ' After trimming and removing quote characters, a non-empty address is saved only if
            ' IsValidEmail accepts it; otherwise the user is told and nothing is written. An empty
            ' cell clears the stored address.
            If Mail <> "" Then
                If Not IsValidEmail(Mail) Then
                    MsgBox("Το email που πληκτρολογήσατε φαίνεται να μην είναι σωστό. Παρακαλώ διορθώστε.", MsgBoxStyle.Critical, "Λάθος email")
                Else
                    SQL = "UPDATE tblUsers SET userEmail='" & Mail & _
                    "' WHERE userPMP='" & PMP & "';"
                    RunSqlAccessR(SQL, -10, 0)
                End If


            Else
                SQL = "UPDATE tblUsers SET userEmail='" & Mail & _
                "' WHERE userPMP='" & PMP & "';"
                RunSqlAccessR(SQL, -10, 0)
            End If

            'Αποθηκεύει στο Access τα τοπικά Table
            Dim YPPANemail = DataGridView1.CurrentRow.Cells("YPPANemail").Value.ToString
            YPPANemail = YPPANemail.Trim
            YPPANemail = YPPANemail.Replace("'", "")
            YPPANemail = YPPANemail.Replace(Chr(34), "")
            ' The second address column follows the same rule as userEmail: blank clears it, and a
            ' non-blank value must pass IsValidEmail before it is saved.
            If YPPANemail <> "" Then
                If Not IsValidEmail(YPPANemail) Then
                    MsgBox("Το email που πληκτρολογήσατε φαίνεται να μην είναι σωστό. Παρακαλώ διορθώστε.", MsgBoxStyle.Critical, "Λάθος email")
                Else
                    SQL = "UPDATE tblUsers SET YPPANemail='" & YPPANemail & _
                        "' WHERE userPMP='" & PMP & "';"
                    RunSqlAccessR(SQL, -10, 0)

                End If
            Else
                SQL = "UPDATE tblUsers SET YPPANemail='" & YPPANemail & _
                        "' WHERE userPMP='" & PMP & "';"
                RunSqlAccessR(SQL, -10, 0)

            End If

            ' The in-memory user rows still hold the old PMP, so they are found by OldPMP with
            ' quotes doubled for the Select filter syntax. Only userPMP and TeMobile are copied
            ' into them.
            expression = "userPMP = '" & Replace(OldPMP, "'", "''") & "'"

            Dim foundUserRows = tblUsers_.Select(expression)
            For Each foundUserRow In foundUserRows
                foundUserRow("userPMP") = DataGridView1.CurrentRow.Cells("PMP").Value
                foundUserRow("TeMobile") = DataGridView1.CurrentRow.Cells("TeMobile").Value

            Next

            ' These copy routines run only after both in-memory tables have been edited.
            CopyTableTeachers_()
            CopytblUsersTable_()

        End If
    End Sub
    ''' <summary>
    ''' Sets the student controls' visibility to match whichever radio button starts checked,
    ''' because CheckedChanged has not fired yet at load time.
    ''' </summary>
    Private Sub FrmStudents_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If rbStudents.Checked Then
            pbStudentImage.Visible = True
            cmdAddPicture.Visible = True
            cmdDeletePicture.Visible = True
            cmdAddPictureBulk.Visible = True
            cmdDeletePictureAll.Visible = True
            lblStudent.Visible = True
            cmdDelete.Visible = True
            CmdAdd.Visible = True
            Label1.Visible = True
            Label2.Visible = True
            Label3.Visible = True
            Label4.Visible = True
            Label5.Visible = True
            txtAM.Visible = True
            txtLastName.Visible = True
            txtFirstName.Visible = True
            cbClass.Visible = True
            cbOMP.Visible = True
        Else
            pbStudentImage.Visible = False
            cmdAddPicture.Visible = False
            cmdDeletePicture.Visible = False
            cmdAddPictureBulk.Visible = False
            cmdDeletePictureAll.Visible = False
            lblStudent.Visible = False
            cmdDelete.Visible = False
            CmdAdd.Visible = False
            Label1.Visible = False
            Label2.Visible = False
            Label3.Visible = False
            Label4.Visible = False
            Label5.Visible = False
            txtAM.Visible = False
            txtLastName.Visible = False
            txtFirstName.Visible = False
            cbClass.Visible = False
            cbOMP.Visible = False
        End If
        SetSelect(Me)
    End Sub
    ''' <summary>
    ''' Runs on every selection change, and is also called directly with Nothing for the event data
    ''' after a bulk photo import to refresh the picture.
    ''' </summary>
    Private Sub DataGridView1_SelectionChanged(sender As Object, e As EventArgs) Handles DataGridView1.SelectionChanged
        If rbStudents.Checked Then
            'Όταν υπάρχει επιλεγμένη γραμμή δείξε τη φωτογραφία του μαθητή
            If DataGridView1.Columns.Contains("StudentID") And Not IsNothing(DataGridView1.CurrentRow) Then
                ' The StudentID column check matters because selection can change while the
                ' teacher table is still bound during a mode switch. In that case the photo lookup
                ' is skipped.
                Me.Cursor = Cursors.WaitCursor
                Dim SQL = "SELECT Class, AM, LastName, FirstName, Photo FROM Students WHERE StudentID=" & DataGridView1.CurrentRow.Cells("StudentID").Value
                Dim RunQueryTable As DataTable = RunSqlAccessR(SQL, -10, 0)


                ' If the student row is no longer in the database, the old picture and label are
                ' left as they were, and the cursor is restored before leaving.
                If RunQueryTable.Rows.Count = 0 Then
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If

                If Not IsDBNull(RunQueryTable.Rows(0).Item("Photo")) Then
                    Dim arrImage = CType(RunQueryTable.Rows(0).Item("Photo"), Byte())
                    If Not arrImage Is Nothing Then
                        ' The decoded image is copied into a new Bitmap so the picture box does
                        ' not depend on the stream after the Using blocks dispose it.
                        Using ms As New MemoryStream(arrImage, 0, arrImage.Length)
                            ms.Write(arrImage, 0, arrImage.Length)
                            ms.Position = 0
                            Using img = Image.FromStream(ms, True)
                                pbStudentImage.BackgroundImage = New Bitmap(img)
                            End Using
                        End Using
                    End If
                Else
                    ' A NULL Photo clears the box, so the previous student's picture does not stay
                    ' on screen.
                    pbStudentImage.BackgroundImage = Nothing
                End If

                ' The label reads class, AM, last name and first name, separated by spaces.
                lblStudent.Text = RunQueryTable.Rows(0).Item("Class") & " " & _
                                  RunQueryTable.Rows(0).Item("AM") & " " & _
                                  RunQueryTable.Rows(0).Item("LastName") & " " & _
                                  RunQueryTable.Rows(0).Item("FirstName")
                Me.Cursor = Cursors.Default
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads the chosen file into the picture box, then re-encodes it in its own format to get the
    ''' bytes for the selected grid row's StudentID. Cancelling the dialog only restores the cursor.
    ''' </summary>
    Private Sub CmdAddPicture_Click(sender As Object, e As EventArgs) Handles cmdAddPicture.Click
        Me.Cursor = Cursors.WaitCursor
        'Εισαγωγή φωτογραφίας του μαθητή
        Dim CD = New OpenFileDialog() With {.Filter = "Image files (*.jpg)|*.jpg|Image files (*.png)|*.png|All files (*.*)|*.*", .FilterIndex = 1, .RestoreDirectory = True}
        If CD.ShowDialog() = Windows.Forms.DialogResult.OK Then
            pbStudentImage.BackgroundImage = Image.FromFile(CD.FileName)
            Dim MS = New MemoryStream
            pbStudentImage.BackgroundImage.Save(MS, pbStudentImage.BackgroundImage.RawFormat)
            Dim arrImage As Byte() = MS.ToArray()
            Dim StId As Integer
            StId = DataGridView1.CurrentRow.Cells("StudentID").Value
            RunSqlAccessPicture(arrImage, StId)
        End If
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Writes photo bytes to Students.Photo for one StudentID, passing the bytes as a parameter
    ''' rather than as SQL text. The returned DataTable is always the empty one created here. Any
    ''' error shows the message, warns that the program will close, and ends the application with
    ''' End.
    ''' </summary>
    Function RunSqlAccessPicture(Photo As Byte(), StId As Integer)
        Me.Cursor = Cursors.WaitCursor
        Dim Conv As SqlConnection = Nothing
        Dim Command As SqlCommand
        Dim Result As New DataTable
        Try
            Conv = New SqlConnection("Data Source=" & DataSource & ";Initial Catalog=" & InitialCatalog & ";User ID=" & UserID & ";Password=" & Password & ";")
            Conv.Open()
            Command = New SqlCommand("UPDATE Students SET Photo=@Photo Where StudentID=" & StId, Conv)
            Command.Parameters.AddWithValue("@Photo", Photo)
            Command.ExecuteNonQuery()
            Conv.Close()
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Critical, "Error: " & Err.Number)
            MsgBox("Παρουσιάστηκε κρίσιμο σφάλμα και η εφαρμογή θα τερματιστεί." & vbCrLf & _
                      "Ξεκινήστε ξανά την εφαρμογή. Αν το πρόβλημα συνεχιστεί επικοινωνήστε με τον υπεύθυνο του προγράμματος.", MsgBoxStyle.Critical, "Κρίσιμο Σφάλμα")
            End
        Finally
            Conv.Close()
        End Try
        Me.Cursor = Cursors.WaitCursor
        Return Result
    End Function
    ''' <summary>
    ''' Sets Photo to NULL only for the student in the current grid row, after a Yes/No
    ''' confirmation.
    ''' </summary>
    Private Sub CmdDeletePicture_Click(sender As Object, e As EventArgs) Handles cmdDeletePicture.Click
        'Διαγραφή φωτογραφίας του μαθητή
        If MsgBox("Σίγουρα θέλετε να διαγράψετε τη φωτογραφία του μαθητή/τριας;", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Διαγραφή Φωτογραφίας") = MsgBoxResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            Dim SQL As String
            Dim StId As Integer
            StId = DataGridView1.CurrentRow.Cells("StudentID").Value
            SQL = "UPDATE Students SET Photo=Null Where StudentID=" & StId
            RunSqlAccessR(SQL, -10, 0)
            pbStudentImage.BackgroundImage = Nothing
            Me.Cursor = Cursors.Default
            MsgBox("Η φωτογραφία διαγράφηκε με επιτυχία.", MsgBoxStyle.Information, "Διαγραφή Φωτογραφίας")
        Else
            MsgBox("Η διαγραφή ακυρώθηκε.", MsgBoxStyle.Information, "Διαγραφή Φωτογραφίας")
        End If
    End Sub
    ''' <summary>
    ''' The UPDATE has no WHERE clause, so every student's photo is cleared.
    ''' </summary>
    Private Sub CmdDeletePictureAll_Click(sender As Object, e As EventArgs) Handles cmdDeletePictureAll.Click
        'Διαγραφή φωτογραφίας όλων των μαθητών
        If MsgBox("Σίγουρα θέλετε να διαγράψετε όλες τις φωτογραφίες;", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Διαγραφή Φωτογραφίών") = MsgBoxResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            Dim SQL As String
            SQL = "UPDATE Students SET Photo=Null"
            RunSqlAccessR(SQL, -10, 0)
            pbStudentImage.BackgroundImage = Nothing
            Me.Cursor = Cursors.Default
            MsgBox("Η φωτογραφίες διαγράφηκαν με επιτυχία.", MsgBoxStyle.Information, "Διαγραφή Φωτογραφίών")
        Else
            MsgBox("Η διαγραφή ακυρώθηκε.", MsgBoxStyle.Information, "Διαγραφή Φωτογραφίών")
        End If
    End Sub
    ''' <summary>
    ''' Photos are matched to students by file name, which must be the student's AM, for example
    ''' 12345.jpg. A file named default.jpg or default.png is then given to every student still
    ''' without a photo. Existing photos are cleared first.
    ''' </summary>
    Private Sub CmdAddPictureBulk_Click(sender As Object, e As EventArgs) Handles cmdAddPictureBulk.Click
        'Εισαγωγή των φωτογραφιών από φάκελο
        If MsgBox("Η διαδικασία θα διαγράψει όλες τις φωτογραφίες και θα τις αντικαταστήσει με νέες." & vbCrLf & _
                  "Σίγουρα θέλετε να προχωρήσετε;", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Αντικατάσταση φωτογραφιών") = MsgBoxResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            Dim FolderDiag = New FolderBrowserDialog()
            If FolderDiag.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim Selected_Folder As String = FolderDiag.SelectedPath
                Dim FolderInfo As New IO.DirectoryInfo(Selected_Folder)
                Dim Fls = FolderInfo.GetFiles("*.*")
                ' The clear runs when the folder holds any files at all, even if none of them is a
                ' .jpg or .png.
                If Fls.Length > 0 Then
                    Dim SQL As String
                    SQL = "UPDATE Students SET Photo=Null"
                    RunSqlAccessR(SQL, -10, 0)
                Else
                    MsgBox("Δεν βρέθηκαν φωτογραφίες στο φάκελο.", MsgBoxStyle.Information, "Δεν βρέθηκαν φωτογραφίες")
                End If
                ' First pass: each .jpg or .png whose name gives a non-zero number is stored on
                ' the student with that AM. Default files fall through here because their name
                ' does not convert.
                For Each Fl In Fls
                    If LCase(Fl.Extension) = ".jpg" Or LCase(Fl.Extension) = ".png" Then
                        pbStudentImage.BackgroundImage = Image.FromFile(Fl.FullName)
                        Dim MS = New MemoryStream
                        pbStudentImage.BackgroundImage.Save(MS, pbStudentImage.BackgroundImage.RawFormat)
                        Dim arrImage As Byte() = MS.ToArray()
                        Dim StId As Integer
                        ' Disposing the image releases the file that Image.FromFile opened before
                        ' the next file is loaded.
                        pbStudentImage.BackgroundImage.Dispose()
                        pbStudentImage.BackgroundImage = Nothing

                        Dim AM = 0
                        Try
                            ' The text before the first dot is converted to the Integer AM. For
                            ' 12345.jpg, InStr finds the dot at 6, so Left takes "12345" and AM
                            ' becomes 12345. For photo.jpg the conversion throws, the error is
                            ' swallowed, and AM stays 0. A name with no dot makes Left's length
                            ' -1, which also throws.
                            AM = Strings.Left(Fl.Name, InStr(Fl.Name, ".") - 1)
                        Catch ex As Exception
                        End Try
                        If AM <> 0 Then
                            Dim SQL = "SELECT StudentID FROM Students WHERE AM=" & CStr(AM)
                            Dim RunQueryTable As DataTable = RunSqlAccessR(SQL, -10, 0)

                            If RunQueryTable.Rows.Count > 0 Then
                                StId = RunQueryTable.Rows(0).Item("StudentID")
                                RunSqlAccessPicture(arrImage, StId)
                            Else
                            End If
                        End If
                    End If
                Next
                ' Second pass: runs after every named photo is stored, so the default image
                ' reaches only students whose Photo is still NULL. The default file is re-read and
                ' re-encoded once per student.
                For Each Fl In Fls
                    If LCase(Fl.Name) = "default.jpg" Or LCase(Fl.Name) = "default.png" Then
                        Dim SQL = "SELECT StudentID FROM Students WHERE Photo IS Null"
                        Dim RunQueryTable As DataTable = RunSqlAccessR(SQL, -10, 0)

                        For Each DR As DataRow In RunQueryTable.Rows
                            pbStudentImage.BackgroundImage = Image.FromFile(Fl.FullName)
                            Dim MS = New MemoryStream
                            pbStudentImage.BackgroundImage.Save(MS, pbStudentImage.BackgroundImage.RawFormat)
                            Dim arrImage As Byte() = MS.ToArray()
                            pbStudentImage.BackgroundImage.Dispose()
                            pbStudentImage.BackgroundImage = Nothing
                            RunSqlAccessPicture(arrImage, DR.Item("StudentID"))
                        Next
                    End If
                Next
                DataGridView1_SelectionChanged(DataGridView1, Nothing)
            Else
                MsgBox("Η διαδικασία φόρτωσης των φωτογραφιών ακυρώθηκε.", MsgBoxStyle.Information, "Ακύρωση φόρτωσης φωτογραφιών")
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            MsgBox("Η φόρτωση των φωτογραφιών ολοκληρώθηκε με επιτυχία", MsgBoxStyle.Information, "Επιτυχία Φόρτωσης Φωτογραφιών")
            Me.Cursor = Cursors.Default
        Else
            MsgBox("Η διαδικασία φόρτωσης των φωτογραφιών ακυρώθηκε.", MsgBoxStyle.Information, "Ακύρωση φόρτωσης φωτογραφιών")
        End If
    End Sub
    ''' <summary>
    ''' A single MouseLeave handler for all four photo buttons hides the help label. Each button's
    ''' MouseMove handler sets its own text.
    ''' </summary>
    Private Sub CmdAddPictureBulk_MouseLeave(sender As Object, e As EventArgs) Handles cmdAddPictureBulk.MouseLeave, cmdDeletePicture.MouseLeave, cmdDeletePictureAll.MouseLeave, cmdAddPicture.MouseLeave
        lblPhotoInstructions.Visible = False
    End Sub
    Private Sub CmdAddPictureBulk_MouseMove(sender As Object, e As MouseEventArgs) Handles cmdAddPictureBulk.MouseMove
        lblPhotoInstructions.Visible = True
        lblPhotoInstructions.Text = "Αποθηκεύσετε τις φωτογραφίες σε ένα φάκελο δίνοντας ως όνομα τον ΑΜ του μαθητή και την επέκταση .jpg ή .png." & _
                                    " Ονομάστε μια φωτογραφία Default για να την καταχωρήσετε στους μαθητές για τους οποίους δεν έχετε φωτογραφία."
    End Sub
    Private Sub CmdAddPicture_MouseMove(sender As Object, e As MouseEventArgs) Handles cmdAddPicture.MouseMove
        lblPhotoInstructions.Visible = True
        lblPhotoInstructions.Text = "Επιλέξτε φωτογραφία με επέκταση .jpg ή .png για να την καταχωρήσετε στον επιλεγμένο μαθητή/τρια."
    End Sub
    Private Sub CmdDeletePicture_MouseMove(sender As Object, e As EventArgs) Handles cmdDeletePicture.MouseMove
        lblPhotoInstructions.Visible = True
        lblPhotoInstructions.Text = "Διαγραφή της καταχωρημένης φωτογραφίας για τον επιλεγμένο μαθητή/τρια."
    End Sub
    Private Sub CmdDeletePictureAll_MouseMove(sender As Object, e As MouseEventArgs) Handles cmdDeletePictureAll.MouseMove
        lblPhotoInstructions.Visible = True
        lblPhotoInstructions.Text = "Διαγραφή όλων των καταχωρημένων φωτογραφιών."
    End Sub
    ''' <summary>
    ''' Deletes the student in the current grid row, found by its AM, along with that student's
    ''' choices and registration rows. A non-numeric AM ends the handler with no message.
    ''' </summary>
    Private Sub CmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click
        'Διαγραφή μαθητή
        Dim SQL, AM, Students, LastName, FirstName As String
        Dim RunQueryTable As DataTable
        AM = DataGridView1.CurrentRow.Cells("AM").Value
        If Not IsNumeric(AM) Then Exit Sub
        Dim AM_Value As Decimal = CDec(AM)
        SQL = "SELECT AM, LastName, FirstName, Class FROM Students WHERE AM=@p0"
        RunQueryTable = RunSqlParameters(SQL, AM_Value)
        LastName = ""
        FirstName = ""
        Students = AM
        ' If no student has this AM, the confirmation shows only the number. After Yes, the
        ' StudentID lookup below finds nothing and nothing is deleted.
        If RunQueryTable.Rows.Count > 0 Then
            LastName = RunQueryTable.Rows(0).Item("LastName")
            FirstName = RunQueryTable.Rows(0).Item("FirstName")
            Students = Students & " " & LastName & " " & FirstName
        End If
        If MsgBox("Η ενέργεια αυτή θα διαγράψει τον επιλεγμένο μαθητή: " & Students & vbCrLf & _
                  "Σίγουρα θέλετε να προχωρήσετε;", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Διαγραφή Μαθητή") = MsgBoxResult.Yes Then
            SQL = "SELECT StudentID FROM Students WHERE AM=@p0"
            RunQueryTable = RunSqlParameters(SQL, AM_Value)
            If RunQueryTable.Rows.Count > 0 Then
                Dim StId As Integer
                StId = RunQueryTable.Rows(0).Item("StudentID")
                SQL = "DELETE FROM Students WHERE StudentID=" & StId
                RunSqlAccessR(SQL, -10, 0)
                ' A second delete removes any student whose rightmost AM_Length characters of AM
                ' equal the same number.
                SQL = "DELETE FROM Students WHERE RIGHT(AM," & AM_Length & ")=@p0"
                RunSqlParameters(SQL, AM_Value)

                ' StudentChoices is keyed by StudentID, while the three registration tables are
                ' keyed by AM.
                SQL = "DELETE FROM StudentChoices WHERE StudentID=" & StId
                RunSqlAccessR(SQL, -10, 0)
                SQL = "DELETE FROM tblRegistration_Students WHERE AM=@p0"
                RunSqlParameters(SQL, AM_Value)
                SQL = "DELETE FROM tblRegistration_Registration WHERE AM=@p0"
                RunSqlParameters(SQL, AM_Value)
                SQL = "DELETE FROM tblRegistration_OtherInfo WHERE AM=@p0"
                RunSqlParameters(SQL, AM_Value)
                ' Clearing the inputs, copying the Students table and rebuilding the grid keep the
                ' form in step with the delete.
                resetValues()
                CopyTableStudents_()
                LoadStudents()
            Else
                'Λάθος ΑΜ, ή ο μαθητής δε υπάρχει
            End If
        End If
    End Sub
    ''' <summary>
    ''' Adds a new student, or updates the existing one when the typed AM is already in Students.
    ''' The update path also moves the student, and their registration rows, to the AM typed in
    ''' txtAM_New. Apostrophes are stripped from every input.
    ''' </summary>
    Private Sub CmdAdd_Click(sender As Object, e As EventArgs) Handles CmdAdd.Click
        'Προσθήκη ή ενημέρωση ενός μαθητή
        Dim SQL, AM, FirstName, LastName, Class_, OMP As String
        AM = Replace(txtAM.Text, "'", "")
        FirstName = Replace(txtFirstName.Text, "'", "")
        LastName = Replace(txtLastName.Text, "'", "")
        Class_ = Replace(cbClass.Text, "'", "")
        OMP = cbOMP.Text.Replace("'", "")
        ' AM, first name, last name and class are required, and AM must be numeric because it is
        ' compared as a decimal. OMP may be left empty.
        If AM = "" Or FirstName = "" Or LastName = "" Or Class_ = "" Or Not IsNumeric(AM) Then
            MsgBox("Δεν έχετε συμπληρώσει όλα τα στοιχεία του μαθητή." & vbCrLf & _
                              "Η αποθήκευση δεν μπορεί να προχωρήσει.", MsgBoxStyle.Information, _
                              "Ακύρωση Αποθήκευσης")
            Exit Sub
        End If
        Dim RunQueryTable As DataTable
        Dim MsgAns = ""
        Dim MsgTitle As String
        SQL = "SELECT StudentID FROM Students WHERE AM=@p0"
        RunQueryTable = RunSqlParameters(SQL, CDec(AM))
        If RunQueryTable.Rows.Count > 0 Then
            'Update
            Dim AM_Search As String
            AM_Search = Replace(txtAM_New.Text, "'", "")
            If AM_Search = "" Then
                MsgBox("Δεν έχετε συμπληρώσει τον Νέο ΑΜ του μαθητή." & vbCrLf & _
                          "Η αποθήκευση δεν μπορεί να προχωρήσει.", MsgBoxStyle.Information, _
                          "Ακύρωση Αποθήκευσης")
                Exit Sub
            End If
            ' The name, class and OMP update is matched by the old AM, so it must run before the
            ' AM itself is changed below. If the new AM equals the old one, the AM updates rewrite
            ' the same value.
            SQL = "UPDATE Students SET LastName = @p0,FirstName = @p1" & _
             ",Class = @p2,OMP = @p3 WHERE AM=@p4"
            RunSqlParameters(SQL, LastName, FirstName, Class_, OMP, CDec(AM))
            SQL = "UPDATE Students SET AM = @p0 WHERE AM=@p1"
            RunSqlParameters(SQL, AM_Search, CDec(AM))
            SQL = "UPDATE tblRegistration_Students SET AM = @p0 WHERE AM=@p1"
            RunSqlParameters(SQL, AM_Search, CDec(AM))
            SQL = "UPDATE tblRegistration_Registration SET AM = @p0 WHERE AM=@p1"
            RunSqlParameters(SQL, AM_Search, CDec(AM))
            SQL = "UPDATE tblRegistration_OtherInfo SET AM = @p0 WHERE AM=@p1"
            RunSqlParameters(SQL, AM_Search, CDec(AM))
            MsgAns = "Τα στοιχεία του μαθητή ενημερώθηκαν"
            MsgTitle = "Ενημέρωση στοιχείων"
        Else
            'Insert
            SQL = "INSERT INTO Students (AM, LastName, FirstName, Class, OMP ) VALUES (" & _
            "@p0, @p1, @p2, @p3, @p4)"
            ' A new student is written to both Students and tblRegistration_Students; class is
            ' stored only in Students.
            RunSqlParameters(SQL, AM, LastName, FirstName, Class_, OMP)
            SQL = "INSERT INTO tblRegistration_Students (AM, LastName, FirstName, OMP) VALUES (" & _
            "@p0, @p1, @p2, @p3)"
            RunSqlParameters(SQL, AM, LastName, FirstName, OMP)
            MsgAns = "ο μαθητής προστέθηκε κανονικά."
            MsgTitle = "Προσθήκη Μαθητή"

        End If
        ' The in-memory Students table is copied and the grid rebuilt before the form is reset to
        ' add mode.
        CopyTableStudents_()
        LoadStudents()
        MsgBox(MsgAns, MsgBoxStyle.Information, MsgTitle)
        resetValues()
    End Sub
    Private Function RunSqlParameters(SQL As String, ParamArray Values() As Object) As DataTable
        Dim Result As New DataTable
        Try
            Using Conv As New SqlConnection("Data Source=" & DataSource & ";Initial Catalog=" & InitialCatalog & ";User ID=" & UserID & ";Password=" & Password & ";")
                Using Command As New SqlCommand(SQL, Conv)
                    For i = 0 To Values.Length - 1
                        Command.Parameters.AddWithValue("@p" & i, Values(i))
                    Next
                    Using Adapter As New SqlDataAdapter(Command)
                        Adapter.Fill(Result)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Critical, "Error: " & Err.Number)
            MsgBox("Παρουσιάστηκε κρίσιμο σφάλμα και η εφαρμογή θα τερματιστεί." & vbCrLf & _
                      "Ξεκινήστε ξανά την εφαρμογή. Αν το πρόβλημα συνεχιστεί επικοινωνήστε με τον υπεύθυνο του προγράμματος.", MsgBoxStyle.Critical, "Κρίσιμο Σφάλμα")
            End
        End Try
        Return Result
    End Function
    ''' <summary>
    ''' Returns the input area to add mode: fields empty, button caption set back, and the new-AM
    ''' label and box hidden.
    ''' </summary>
    Private Sub resetValues()
        txtAM.Text = ""
        txtLastName.Text = ""
        txtFirstName.Text = ""
        cbClass.Text = ""
        cbOMP.Text = ""
        CmdAdd.Text = "Προσθήκη"
        Label6.Visible = False
        txtAM_New.Visible = False
        txtAM_New.Text = ""
    End Sub
    ''' <summary>
    ''' Looks the student up by AM on every keystroke. A match fills the fields, switches the button
    ''' to update mode, shows the new-AM box seeded with the current AM, and moves the grid's
    ''' current cell to that student. Empty or non-numeric text changes nothing.
    ''' </summary>
    Private Sub txtAM_TextChanged(sender As Object, e As EventArgs) Handles txtAM.TextChanged
        Dim SQL, AM_Search As String
        Dim RunQueryTable As DataTable
        AM_Search = Replace(txtAM.Text, "'", "")
        If AM_Search <> "" AndAlso IsNumeric(AM_Search) Then
            SQL = "SELECT AM, LastName, FirstName, Class, OMP FROM Students WHERE AM=@p0"
            RunQueryTable = RunSqlParameters(SQL, CDec(AM_Search))
            If RunQueryTable.Rows.Count > 0 Then
                txtFirstName.Text = RunQueryTable.Rows(0).Item("FirstName") & ""
                txtLastName.Text = RunQueryTable.Rows(0).Item("LastName") & ""
                cbClass.Text = RunQueryTable.Rows(0).Item("Class") & ""
                cbOMP.Text = RunQueryTable.Rows(0).Item("OMP") & ""
                CmdAdd.Text = "Ενημέρωση"
                Label6.Visible = True
                txtAM_New.Visible = True
                txtAM_New.Text = AM_Search

                ' The loop does not stop at the first hit, so if several rows match, the last one
                ' becomes current. Setting CurrentCell also raises SelectionChanged, which shows
                ' that student's photo.
                For Each rw As DataGridViewRow In DataGridView1.Rows
                    If rw.Cells("AM").Value = AM_Search Then
                        DataGridView1.CurrentCell = rw.Cells("AM")
                    End If
                Next

            Else
                ' With no match the form returns to add mode, but the name, class and OMP fields
                ' keep whatever they held.
                CmdAdd.Text = "Προσθήκη"
                Label6.Visible = False
                txtAM_New.Visible = False
                txtAM_New.Text = ""
            End If
        End If
    End Sub
End Class
