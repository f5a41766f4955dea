' Edits the grades of one declared test, chosen by DeclareTestID. On load it reads that test's row
' into the header labels, comment box and report flag, then binds a grid listing each student of
' the test's class or who has it as a choice, along with any stored grade and comment. Edits made
' after loading mark the form dirty and add an asterisk to the caption. Saving prunes stale grade
' rows, writes the test fields and one grade row per student, then reloads the grid, which clears
' the dirty mark.
Imports System.ComponentModel

Public Class FrmEditTests_AddGrades

    ''' <summary>
    ''' Starts at -1 and must be set before the form loads, because every query concatenates it.
    ''' </summary>
    Public _DeclareTestID As Integer = -1


    ''' <summary>
    ''' The String property wraps an Integer field, so the setter converts implicitly: "42" is
    ''' stored as 42, and a non-numeric string throws on assignment.
    ''' </summary>
    Public Property DeclareTestID As String
        Get
            Return _DeclareTestID
        End Get
        Set(ByVal value As String)
            _DeclareTestID = value
        End Set
    End Property

    Dim is_Dirty As Boolean = False

    ''' <summary>
    ''' Shared handler for every wired input event; the trailing-asterisk check keeps repeated
    ''' events from stacking more than one "*" on the caption.
    ''' </summary>
    Private Sub SetIsDirty(ByVal sender As Object, e As System.EventArgs)
        is_Dirty = True
        Dim currentText = Me.Text

        If Strings.Right(currentText, 1) <> "*" Then
            Me.Text = Me.Text & "*"
        End If
    End Sub

    ''' <summary>
    ''' Removes exactly one trailing asterisk, undoing what SetIsDirty added.
    ''' </summary>
    Private Sub ClearSetIsDirty()
        is_Dirty = False
        Dim currentText = Me.Text

        If Strings.Right(currentText, 1) = "*" Then
            Me.Text = Strings.Left(currentText, currentText.Length - 1)
        End If
    End Sub

    ''' <summary>
    ''' Walks the whole control tree and hooks each editable control's change event to SetIsDirty;
    ''' each call adds another set of handlers, so it runs once, after the data is loaded.
    ''' </summary>
    Private Sub AddDirtyEvent(ctrl As Control)
        For Each mycontrol As Control In ctrl.Controls
            ' using as to try to cast
            If TypeOf mycontrol Is TextBox Then
                Dim control As TextBox = TryCast(mycontrol, TextBox)
                AddHandler control.TextChanged, AddressOf SetIsDirty
            End If

            If TypeOf mycontrol Is ComboBox Then
                Dim control As ComboBox = TryCast(mycontrol, ComboBox)
                AddHandler control.SelectedIndexChanged, AddressOf SetIsDirty
            End If

            If TypeOf mycontrol Is DataGridView Then
                Dim control As DataGridView = TryCast(mycontrol, DataGridView)
                AddHandler control.CellValueChanged, AddressOf SetIsDirty
                AddHandler control.UserDeletedRow, AddressOf SetIsDirty
            End If

            If TypeOf mycontrol Is RadioButton Then
                Dim control As RadioButton = TryCast(mycontrol, RadioButton)
                AddHandler control.CheckedChanged, AddressOf SetIsDirty
            End If

            If TypeOf mycontrol Is CheckBox Then
                Dim control As CheckBox = TryCast(mycontrol, CheckBox)
                AddHandler control.CheckedChanged, AddressOf SetIsDirty
            End If

            If TypeOf mycontrol Is DateTimePicker Then
                Dim control As DateTimePicker = TryCast(mycontrol, DateTimePicker)
                AddHandler control.ValueChanged, AddressOf SetIsDirty
            End If

            ' if control is a container control, call this function  recursively
            If mycontrol.Controls.Count > 0 Then
                AddDirtyEvent(mycontrol)
            End If
        Next

    End Sub

    Private Sub FrmEditTests_AddGrades_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim sql As String
        Dim s As String
        Dim dtTests As DataTable
        Dim dtSettings As DataTable

        ' Rows(0) is read directly below, so a DeclareTestID with no matching row throws here.
        sql = "SELECT DeclareTestID, tstTmSynd, tstSubject, tstTestDate, tstComment, tstRetDate, TestIncludeInReports FROM tblDeclareTest Where DeclareTestID=" & DeclareTestID
        s = sql

        dtTests = RunSqlAccessR(s, -10, 0)

        lblSubject.Text = dtTests.Rows(0)("tstSubject")
        lblTmSynd.Text = dtTests.Rows(0)("tstTmSynd")
        lbltstDate.Text = CDate(dtTests.Rows(0)("tstTestDate")).ToString("dddd, dd MMM yyyy")
        txtTstComment.Text = dtTests.Rows(0)("tstComment").ToString
        chkTestIncludeInReports.Checked = CBool(dtTests.Rows(0)("TestIncludeInReports"))

        ' Students are bound before the handlers are wired, so filling the form does not mark it
        ' dirty.
        LoadStudents()

        sql = "SELECT tstRetDateChangeAllow FROM Settings"
        s = sql

        dtSettings = RunSqlAccessR(s, -10, 0)

        ' The setting is a day count. When it is null or zero the picker stays enabled. Otherwise
        ' a stored return date older than server time minus that many days locks the picker: with
        ' 7, a date 10 days ago is locked and one 3 days ago stays editable.
        If Not IsDBNull(dtSettings.Rows(0)("tstRetDateChangeAllow")) AndAlso dtSettings.Rows(0)("tstRetDateChangeAllow") <> 0 Then
            DtretDate.Enabled = True
            If Not IsDBNull(dtTests.Rows(0)("tstRetDate")) Then
                DtretDate.Value = CDate(dtTests.Rows(0)("tstRetDate").ToString)
                If DtretDate.Value < GetDateTimeFromSQLServer.AddDays(-dtSettings.Rows(0)("tstRetDateChangeAllow")) Then
                    DtretDate.Enabled = False
                End If
            End If

        Else
            DtretDate.Enabled = True
        End If

        ' Wired last so that only user edits set the dirty flag.
        AddDirtyEvent(Me)
    End Sub

    Private Sub LoadStudents()
        Dim sql As String
        Dim s As String
        Dim dtStudents As DataTable

        ' Inner query: the UNION merges students whose class equals tstTmSynd with students whose
        ' StudentChoices.Choice equals it, dropping duplicates. The LEFT JOIN keeps students
        ' without a grade row, whose grade and comment then come back as DBNull.
        sql = "SELECT A.DeclareTestID, A.StudentID, A.ΑΜ, A.Επίθετο, A.Όνομα, A.Τμήμα, tblDeclareTest_Grades.Grade AS Βαθμολογία, tblDeclareTest_Grades.StudentComment AS Σχόλιο " & vbCrLf &
              "FROM (SELECT DeclareTestID, StudentID,AM AS ΑΜ,LastName AS Επίθετο, FirstName AS Όνομα, Class AS Τμήμα, '' AS Βαθμολογία, '' AS Σχόλιο FROM Students JOIN tblDeclareTest ON tstTmSynd=Class Where DeclareTestID=" & DeclareTestID & vbCrLf &
              "UNION " & vbCrLf &
              "SELECT DeclareTestID, Students.StudentID,AM AS ΑΜ,LastName AS Επίθετο, FirstName AS Όνομα, Class AS Τμήμα, '' AS Βαθμολογία, '' AS Σχόλιο  " & vbCrLf &
              "FROM StudentChoices JOIN Students ON StudentChoices.StudentID =Students.StudentID " & vbCrLf &
              "JOIN tblDeclareTest ON tblDeclareTest.tstTmSynd=StudentChoices.Choice Where DeclareTestID=" & DeclareTestID & ") AS A" & vbCrLf &
              "LEFT JOIN tblDeclareTest_Grades on A.StudentID = tblDeclareTest_Grades.StudentID AND A.DeclareTestID=tblDeclareTest_Grades.DeclareTestID" & vbCrLf &
              "ORDER BY A.Επίθετο, A.Όνομα"

        s = sql

        dtStudents = RunSqlAccessR(s, -10, 0)

        dgvGrades.DataSource = dtStudents

        dgvGrades.Columns.Item("StudentID").Visible = False
        dgvGrades.Columns.Item("DeclareTestID").Visible = False
        dgvGrades.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        dgvGrades.Columns.Item("Σχόλιο").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        ' Only the grade and comment columns are left editable.
        For Each myColumn As DataGridViewColumn In dgvGrades.Columns
            Select Case myColumn.Name
                Case "Βαθμολογία", "Σχόλιο"
                Case Else
                    myColumn.ReadOnly = True
            End Select
        Next

        lblTotStudents.Text = dgvGrades.RowCount

        ' Grades of 0 or less are excluded, and SaveChanges stores blank cells as 0. Grades 15, 18
        ' and a blank give AVG = 16.50 rather than 11.00; with no rows AVG is NULL and the label
        ' shows 0.
        sql = "SELECT CONVERT(DECIMAL(10,2),AVG(Grade)) AS MO FROM tblDeclareTest_Grades WHERE DeclareTestID=" & DeclareTestID & " and Grade>0"

        s = sql

        dtStudents = RunSqlAccessR(s, -10, 0)

        If dtStudents.Rows.Count > 0 Then
            lblMO.Text = If(IsDBNull(dtStudents.Rows(0)("MO")), 0, dtStudents.Rows(0)("MO"))
        Else
            lblMO.Text = "0"
        End If

        ' Population standard deviation over the same filtered grades: 15 and 18 give 1.50.
        sql = "SELECT CONVERT(DECIMAL(10,2),STDEVP(Grade)) AS STD FROM tblDeclareTest_Grades WHERE DeclareTestID=" & DeclareTestID & " and Grade>0"

        s = sql

        dtStudents = RunSqlAccessR(s, -10, 0)

        If dtStudents.Rows.Count > 0 And Not IsDBNull(dtStudents.Rows(0)("STD")) Then
            lblSTD.Text = If(IsDBNull(dtStudents.Rows(0)("STD")), 0, dtStudents.Rows(0)("STD"))
        Else
            lblSTD.Text = "0"
        End If

        ' Also runs on the reload that ends SaveChanges, so a save leaves the form clean.
        ClearSetIsDirty()
    End Sub

    Private Sub CmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        SaveChanges()
    End Sub

    Private Sub SaveChanges()
        Dim sql As String
        Dim s As String

        ' Runs first, so grade rows of students no longer listed are deleted before the per-row
        ' inserts and updates.
        CorrectError()

        ' Single and double quotes are removed, not escaped, so they are dropped from the stored
        ' text.
        Dim TestComment As String = Replace(Replace(txtTstComment.Text, "'", ""), """", "")
        Dim SetTestIncludeInReports = If(chkTestIncludeInReports.Checked = True, 1, 0)
        sql = "UPDATE tblDeclareTest SET tstComment ='" & TestComment & "', TestIncludeInReports = " & SetTestIncludeInReports & " WHERE DeclareTestID = " & DeclareTestID

        s = sql

        RunSqlAccessR(s, -10, 0)

        For Each mydatarow As DataGridViewRow In dgvGrades.Rows

            Dim StudentID As Integer = CInt(mydatarow.Cells("StudentID").Value)
            ' A DBNull grade becomes 0. The decimal is formatted with the current culture, so a
            ' comma separator is turned into a dot: 17,5 is written to the SQL as 17.5.
            Dim Grade As String = Replace(Convert.ToDecimal(If(IsDBNull(mydatarow.Cells("Βαθμολογία").Value), 0, mydatarow.Cells("Βαθμολογία").Value)), ",", ".")
            Dim StudentComment As String = If(IsDBNull(mydatarow.Cells("Σχόλιο").Value), "", Replace(Replace(CStr(mydatarow.Cells("Σχόλιο").Value), "'", ""), """", ""))

            Dim dtGrades As DataTable

            ' Upsert by lookup: a missing row is inserted, otherwise the first matching row's id
            ' is updated.
            sql = "SELECT tblDeclareTest_GradesID FROM tblDeclareTest_Grades WHERE DeclareTestID = " & DeclareTestID & " AND StudentID = " & StudentID
            s = sql

            dtGrades = RunSqlAccessR(s, -10, 0)

            If dtGrades.Rows.Count = 0 Then
                sql = "INSERT INTO tblDeclareTest_Grades (DeclareTestID, StudentID, Grade, StudentComment) VALUES (" & DeclareTestID & ", " & StudentID & ", " & Grade & ", '" & StudentComment & "')"

                s = sql

                RunSqlAccessR(s, -10, 0)
            Else
                sql = "UPDATE tblDeclareTest_Grades SET Grade = " & Grade & ", StudentComment ='" & StudentComment & "' WHERE tblDeclareTest_GradesID =" & dtGrades.Rows(0)("tblDeclareTest_GradesID")

                s = sql

                RunSqlAccessR(s, -10, 0)
            End If
        Next

        ' The return date is written only while the picker is enabled, as text in yyyy/MM/dd form.
        If DtretDate.Enabled Then

            Dim currentTime As String = DtretDate.Value.ToString("yyyy/MM/dd")
            sql = "UPDATE tblDeclareTest SET tstRetDate ='" & currentTime & "' WHERE DeclareTestID = " & DeclareTestID

            s = sql

            RunSqlAccessR(s, -10, 0)
        End If

        ' Reloading refreshes the grid and statistics and clears the dirty mark.
        LoadStudents()

        sql = "SELECT * FROM tblDeclareTest"
        s = sql

        ' Reloads tblDeclareTest_ with all tblDeclareTest rows after the updates above.
        tblDeclareTest_ = RunSqlAccessR(s, -10, 0)
    End Sub

    ''' <summary>
    ''' Collects the StudentIDs shown in the grid and deletes this test's stored grade rows for any
    ''' student not among them, such as a student who has left the class or dropped the choice.
    ''' </summary>
    Private Sub CorrectError()
        Dim sql As String
        Dim dtGrades As DataTable
        Dim dbStudentID() As Integer = Nothing

        For Each mydatarow As DataGridViewRow In dgvGrades.Rows
            If IsNothing(dbStudentID) Then
                ReDim dbStudentID(0)
                dbStudentID(0) = CInt(mydatarow.Cells("StudentID").Value)
            Else
                ' Growing to Length elements adds one slot, whose index is the new Length - 1.
                ReDim Preserve dbStudentID(dbStudentID.Length)
                dbStudentID(dbStudentID.Length - 1) = CInt(mydatarow.Cells("StudentID").Value)
            End If
        Next

        sql = "SELECT tblDeclareTest_GradesID, StudentID FROM tblDeclareTest_Grades WHERE DeclareTestID = " & DeclareTestID
        Dim s = sql

        dtGrades = RunSqlAccessR(s, -10, 0)

        For Each dsrow As DataRow In dtGrades.Rows
            If Not dbStudentID.Contains(CInt(dsrow("StudentID"))) Then
                sql = "DELETE FROM tblDeclareTest_Grades WHERE tblDeclareTest_GradesID=" & dsrow("tblDeclareTest_GradesID")
                s = sql

                RunSqlAccessR(s, -10, 0)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Asks only when there are unsaved edits: Yes saves and closes, No closes without saving,
    ''' Cancel keeps the form open.
    ''' </summary>
    Private Sub FrmEditTests_AddGrades_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing
        If is_Dirty Then
            Select Case MsgBox("Υπάρχουν αλλαγές που δεν είναι αποθηκευμένες. Θέλετε να τις αποθηκεύσετε;", MsgBoxStyle.YesNoCancel, "Αποθήκευση")
                Case MsgBoxResult.Yes
                    SaveChanges()
                Case MsgBoxResult.Cancel
                    e.Cancel = True
            End Select
        End If
    End Sub


    Private Sub cmdtstAddGradesOverview_Click(sender As Object, e As EventArgs) Handles cmdtstAddGradesOverview.Click

        ' The wait cursor covers building the dialog. ShowDialog blocks until the dialog closes,
        ' and the cursor is then restored.
        Cursor = Cursors.WaitCursor

        Dim tstAddGradesOverview As New frmEditTests_AddGrades_Overview


        tstAddGradesOverview.ShowDialog()

        tstAddGradesOverview = Nothing

        Cursor = Cursors.WaitCursor
        Cursor = Cursors.Default
    End Sub

End Class
