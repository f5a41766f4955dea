' A database-maintenance dialog whose designer code lays out buttons for loading teacher,
' timetable and student data, for deleting tests, users and activities, and for clearing the
' database. Alongside these sit three checkboxes and two radio buttons. RunSqlStudentChoices opens
' a new connection for each statement, fills a DataTable and reads back the session identity
' value. On any error it shows two messages, calls RestoreBak and ends the process. RestoreBak
' rebuilds Teachers, TimeTable, Students and StudentChoices from their _bak tables through
' RunSqlAccessR.
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmStudentChoices
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Form-level tables created empty together with the form, so they live as long as this form
    ''' instance.
    ''' </summary>
    Dim dtTeachers As New DataTable
    Dim dtClasses As New DataTable

    ''' <summary>
    ''' InitializeComponent must run first, because the WithEvents control fields stay Nothing until
    ''' it assigns them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmStudentChoices))
        Me.cmdStudentClassesAndChoices = New System.Windows.Forms.Button()
        Me.pbcmdLoadTeacherProgramFromExcel = New System.Windows.Forms.ProgressBar()
        Me.cmdDeleteTests = New System.Windows.Forms.Button()
        Me.cmdDeleteUsers = New System.Windows.Forms.Button()
        Me.chkTeacherNames = New System.Windows.Forms.CheckBox()
        Me.chkTeacherTimeTable = New System.Windows.Forms.CheckBox()
        Me.chkStudentNamesClassesChoices = New System.Windows.Forms.CheckBox()
        Me.cmdClearAll = New System.Windows.Forms.Button()
        Me.cmdDeleteAllActivities = New System.Windows.Forms.Button()
        Me.rbOrologio = New System.Windows.Forms.RadioButton()
        Me.rbAsc = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'cmdStudentClassesAndChoices
        '
        Me.cmdStudentClassesAndChoices.Location = New System.Drawing.Point(18, 18)
        Me.cmdStudentClassesAndChoices.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdStudentClassesAndChoices.Name = "cmdStudentClassesAndChoices"
        Me.cmdStudentClassesAndChoices.Size = New System.Drawing.Size(414, 61)
        Me.cmdStudentClassesAndChoices.TabIndex = 3
        Me.cmdStudentClassesAndChoices.Text = "Ανάγνωση δεδομένων για Καθηγητές Ωράριο Μαθητές Τμήματα και Επιλογές"
        Me.cmdStudentClassesAndChoices.UseVisualStyleBackColor = True
        '
        'pbcmdLoadTeacherProgramFromExcel
        '
        Me.pbcmdLoadTeacherProgramFromExcel.Location = New System.Drawing.Point(18, 194)
        Me.pbcmdLoadTeacherProgramFromExcel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.pbcmdLoadTeacherProgramFromExcel.Name = "pbcmdLoadTeacherProgramFromExcel"
        Me.pbcmdLoadTeacherProgramFromExcel.Size = New System.Drawing.Size(414, 35)
        Me.pbcmdLoadTeacherProgramFromExcel.TabIndex = 5
        '
        'cmdDeleteTests
        '
        Me.cmdDeleteTests.Location = New System.Drawing.Point(18, 239)
        Me.cmdDeleteTests.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdDeleteTests.Name = "cmdDeleteTests"
        Me.cmdDeleteTests.Size = New System.Drawing.Size(202, 44)
        Me.cmdDeleteTests.TabIndex = 7
        Me.cmdDeleteTests.Text = "Διαγραφή Διαγωνισμάτων"
        Me.cmdDeleteTests.UseVisualStyleBackColor = True
        '
        'cmdDeleteUsers
        '
        Me.cmdDeleteUsers.Location = New System.Drawing.Point(230, 238)
        Me.cmdDeleteUsers.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmdDeleteUsers.Name = "cmdDeleteUsers"
        Me.cmdDeleteUsers.Size = New System.Drawing.Size(202, 45)
        Me.cmdDeleteUsers.TabIndex = 8
        Me.cmdDeleteUsers.Text = "Διαγραφή Χρηστών"
        Me.cmdDeleteUsers.UseVisualStyleBackColor = True
        '
        'chkTeacherNames
        '
        Me.chkTeacherNames.AutoSize = True
        Me.chkTeacherNames.Checked = True
        Me.chkTeacherNames.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTeacherNames.Location = New System.Drawing.Point(18, 123)
        Me.chkTeacherNames.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkTeacherNames.Name = "chkTeacherNames"
        Me.chkTeacherNames.Size = New System.Drawing.Size(107, 24)
        Me.chkTeacherNames.TabIndex = 9
        Me.chkTeacherNames.Text = "Καθηγητές"
        Me.chkTeacherNames.UseVisualStyleBackColor = True
        '
        'chkTeacherTimeTable
        '
        Me.chkTeacherTimeTable.AutoSize = True
        Me.chkTeacherTimeTable.Checked = True
        Me.chkTeacherTimeTable.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTeacherTimeTable.Location = New System.Drawing.Point(148, 123)
        Me.chkTeacherTimeTable.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkTeacherTimeTable.Name = "chkTeacherTimeTable"
        Me.chkTeacherTimeTable.Size = New System.Drawing.Size(264, 24)
        Me.chkTeacherTimeTable.TabIndex = 10
        Me.chkTeacherTimeTable.Text = "Ωρολόγιο Πρόγραμμα Καθηγητών"
        Me.chkTeacherTimeTable.UseVisualStyleBackColor = True
        '
        'chkStudentNamesClassesChoices
        '
        Me.chkStudentNamesClassesChoices.AutoSize = True
        Me.chkStudentNamesClassesChoices.Checked = True
        Me.chkStudentNamesClassesChoices.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkStudentNamesClassesChoices.Location = New System.Drawing.Point(18, 158)
        Me.chkStudentNamesClassesChoices.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkStudentNamesClassesChoices.Name = "chkStudentNamesClassesChoices"
        Me.chkStudentNamesClassesChoices.Size = New System.Drawing.Size(318, 24)
        Me.chkStudentNamesClassesChoices.TabIndex = 11
        Me.chkStudentNamesClassesChoices.Text = "Μαθητές Τμήματα και επιλογές μαθητών"
        Me.chkStudentNamesClassesChoices.UseVisualStyleBackColor = True
        '
        'cmdClearAll
        '
        Me.cmdClearAll.Location = New System.Drawing.Point(18, 341)
        Me.cmdClearAll.Name = "cmdClearAll"
        Me.cmdClearAll.Size = New System.Drawing.Size(414, 44)
        Me.cmdClearAll.TabIndex = 12
        Me.cmdClearAll.Text = "Καθαρισμός Βάσης Δεδομένων"
        Me.cmdClearAll.UseVisualStyleBackColor = True
        '
        'cmdDeleteAllActivities
        '
        Me.cmdDeleteAllActivities.Location = New System.Drawing.Point(18, 291)
        Me.cmdDeleteAllActivities.Name = "cmdDeleteAllActivities"
        Me.cmdDeleteAllActivities.Size = New System.Drawing.Size(414, 44)
        Me.cmdDeleteAllActivities.TabIndex = 13
        Me.cmdDeleteAllActivities.Text = "Διαγραφή Δραστηριοτήτων"
        Me.cmdDeleteAllActivities.UseVisualStyleBackColor = True
        '
        'rbOrologio
        '
        Me.rbOrologio.AutoSize = True
        Me.rbOrologio.Checked = True
        Me.rbOrologio.Location = New System.Drawing.Point(18, 87)
        Me.rbOrologio.Name = "rbOrologio"
        Me.rbOrologio.Size = New System.Drawing.Size(95, 24)
        Me.rbOrologio.TabIndex = 14
        Me.rbOrologio.TabStop = True
        Me.rbOrologio.Text = "Ωρολόγιο"
        Me.rbOrologio.UseVisualStyleBackColor = True
        '
        'rbAsc
        '
        Me.rbAsc.AutoSize = True
        Me.rbAsc.Location = New System.Drawing.Point(301, 87)
        Me.rbAsc.Name = "rbAsc"
        Me.rbAsc.Size = New System.Drawing.Size(132, 24)
        Me.rbAsc.TabIndex = 15
        Me.rbAsc.Text = "aSc TimeTable"
        Me.rbAsc.UseVisualStyleBackColor = True
        '
        'FrmStudentChoices
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(450, 397)
        Me.Controls.Add(Me.rbAsc)
        Me.Controls.Add(Me.rbOrologio)
        Me.Controls.Add(Me.cmdDeleteAllActivities)
        Me.Controls.Add(Me.cmdClearAll)
        Me.Controls.Add(Me.chkStudentNamesClassesChoices)
        Me.Controls.Add(Me.chkTeacherTimeTable)
        Me.Controls.Add(Me.chkTeacherNames)
        Me.Controls.Add(Me.cmdDeleteUsers)
        Me.Controls.Add(Me.cmdDeleteTests)
        Me.Controls.Add(Me.pbcmdLoadTeacherProgramFromExcel)
        Me.Controls.Add(Me.cmdStudentClassesAndChoices)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmStudentChoices"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Στοιχεία Βάσης Δεδομένων"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' WithEvents lets handlers attach through Handles clauses, and InitializeComponent is the only
    ''' shown code that assigns these fields.
    ''' </summary>
    Friend WithEvents cmdStudentClassesAndChoices As Button
    Friend WithEvents pbcmdLoadTeacherProgramFromExcel As ProgressBar
    Friend WithEvents cmdDeleteTests As Button
    Friend WithEvents cmdDeleteUsers As Button
    ''' <summary>
    ''' All three checkboxes start checked.
    ''' </summary>
    Friend WithEvents chkTeacherNames As CheckBox
    Friend WithEvents chkTeacherTimeTable As CheckBox
    Friend WithEvents chkStudentNamesClassesChoices As CheckBox
    Friend WithEvents cmdClearAll As Button
    Friend WithEvents cmdDeleteAllActivities As Button
    ''' <summary>
    ''' Both radio buttons sit directly on the form, so checking one clears the other, and
    ''' rbOrologio starts checked.
    ''' </summary>
    Friend WithEvents rbOrologio As RadioButton
    Friend WithEvents rbAsc As RadioButton

    ''' <summary>
    ''' Runs one SQL statement and returns its result rows as a DataTable, which is empty for
    ''' statements that return no rows. LastRecID receives the last identity value created on this
    ''' connection, or 0 if there is none.
    ''' </summary>
    Private Function RunSqlStudentChoices(ByVal strSql As String, Optional ByRef LastRecID As Integer = 0, Optional ByVal CommandTimeout As Integer = 0) As Object
        ' Declared outside Try so that the Finally block can reach the connection.
        Dim ConnStr As SqlConnection = Nothing
        Dim dbCmd As SqlCommand
        Dim dbAdaptor As SqlDataAdapter
        Dim dbData As New DataTable
        Try
            ' The connection settings come from members outside this class and are read on every
            ' call, so each call gets its own connection.
            ConnStr = New SqlConnection("Data Source=" & DataSource & _
                                            ";Initial Catalog=" & InitialCatalog & _
                                            ";User ID=" & UserID & _
                                            ";Password=" & Password & ";")
            ConnStr.Open()
            dbCmd = New SqlCommand(strSql, ConnStr)
            dbCmd.CommandType = CommandType.Text
            ' A timeout of 0 or less leaves the command's default timeout in place.
            If CommandTimeout > 0 Then dbCmd.CommandTimeout = CommandTimeout
            dbAdaptor = New SqlDataAdapter(dbCmd)
            dbAdaptor.Fill(dbData)
            ' @@IDENTITY is scoped to the session, so it must be read on the same open connection
            ' that ran the statement.
            dbCmd.CommandText = "SELECT @@IDENTITY AS TEMPVALUE"
            ' When the value is not NULL, ExecuteScalar runs a second time and returns the same
            ' value, because no statement runs in between. For example, after an INSERT that
            ' creates identity 42, LastRecID becomes 42. On a fresh connection that ran only a
            ' SELECT, @@IDENTITY is NULL, so LastRecID becomes 0.
            LastRecID = CInt(If(IsDBNull(dbCmd.ExecuteScalar), 0, dbCmd.ExecuteScalar()))
            ' Close is called again in Finally, and closing an already closed SqlConnection does
            ' nothing.
            ConnStr.Close()
        Catch ex As Exception
            ' Any failure is treated as fatal. The backup tables are restored and the process
            ' ends, so callers never receive a result after an error.
            MsgBox(Err.Description, MsgBoxStyle.Critical, "Error: " & CStr(Err.Number))
            MsgBox("Παρουσιάστηκε κρίσιμο σφάλμα και η εφαρμογή θα τερματιστεί." & vbCrLf & _
                   "Ξεκινήστε ξανά την εφαρμογή. Αν το πρόβλημα συνεχιστεί επικοινωνήστε με τον υπεύθυνο του προγράμματος." & vbCrLf & _
                   "Δεν έχουν γίνει αλλαγές στα δεδομένα", MsgBoxStyle.Critical, "Κρίσιμο Σφάλμα")
            ' Runs before End so the _bak copies are put back before the process stops. RestoreBak
            ' goes through RunSqlAccessR, not this function.
            RestoreBak()

            End
        Finally
            ConnStr.Close()
        End Try

        ' The return type is Object, so callers must cast the result back to DataTable.
        Return dbData
    End Function

    ''' <summary>
    ''' Each block below runs only when its _bak table exists. The live table is dropped if present,
    ''' recreated from the backup, and only then is the backup dropped, so a backup is never lost
    ''' before its copy is made.
    ''' </summary>
    Private Sub RestoreBak()
        Dim strFunction As String = "RestoreBak"
        If InStr(Command(), strFunction) > 0 Then
        End If

        Dim sqlString As String
        Dim dtt As DataTable
        ' The TYPE filter counts only user tables, so a view or other object with the _bak name
        ' does not trigger a restore.
        sqlString = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[Teachers_bak]') AND TYPE IN (N'U')"
        dtt = RunSqlAccessR(sqlString, -10, 0)
        ' OBJECT_ID matches at most one row, so a count of 1 means the user table exists.
        If dtt.Rows.Count = 1 Then
            sqlString = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[Teachers]') AND TYPE IN (N'U')"
            dtt = RunSqlAccessR(sqlString, -10, 0)
            If dtt.Rows.Count = 1 Then
                sqlString = "DROP TABLE Teachers"
                RunSqlAccessR(sqlString, -10, 0)
            End If
            ' SELECT INTO fails if the target table already exists, which is why the live table is
            ' dropped first. It copies columns and data but not keys or indexes.
            sqlString = "SELECT * INTO teachers FROM Teachers_bak"
            RunSqlAccessR(sqlString, -10, 0)
            sqlString = "DROP TABLE Teachers_bak"
            RunSqlAccessR(sqlString, -10, 0)
        End If
        ' Each block is independent: a missing backup leaves its live table as it is, and the
        ' other tables are still restored.
        sqlString = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[TimeTable_bak]') AND TYPE IN (N'U')"
        dtt = RunSqlAccessR(sqlString, -10, 0)
        If dtt.Rows.Count = 1 Then
            sqlString = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[TimeTable]') AND TYPE IN (N'U')"
            dtt = RunSqlAccessR(sqlString, -10, 0)
            If dtt.Rows.Count = 1 Then
                sqlString = "DROP TABLE TimeTable"
                RunSqlAccessR(sqlString, -10, 0)
            End If
            sqlString = "SELECT * INTO TimeTable FROM TimeTable_bak"
            RunSqlAccessR(sqlString, -10, 0)
            sqlString = "DROP TABLE TimeTable_bak"
            RunSqlAccessR(sqlString, -10, 0)
        End If
        ' Same drop, copy, drop sequence as above, applied to Students.
        sqlString = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[Students_bak]') AND TYPE IN (N'U')"
        dtt = RunSqlAccessR(sqlString, -10, 0)
        If dtt.Rows.Count = 1 Then
            sqlString = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[Students]') AND TYPE IN (N'U')"
            dtt = RunSqlAccessR(sqlString, -10, 0)
            If dtt.Rows.Count = 1 Then
                sqlString = "DROP TABLE Students"
                RunSqlAccessR(sqlString, -10, 0)
            End If
            sqlString = "SELECT * INTO Students FROM Students_bak"
            RunSqlAccessR(sqlString, -10, 0)
            sqlString = "DROP TABLE Students_bak"
            RunSqlAccessR(sqlString, -10, 0)
        End If
        ' StudentChoices is restored last, after Students, but none of the copies depends on
        ' another having run.
        sqlString = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[StudentChoices_bak]') AND TYPE IN (N'U')"
        dtt = RunSqlAccessR(sqlString, -10, 0)
        If dtt.Rows.Count = 1 Then
            sqlString = "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[StudentChoices]') AND TYPE IN (N'U')"
            dtt = RunSqlAccessR(sqlString, -10, 0)
            If dtt.Rows.Count = 1 Then
                sqlString = "DROP TABLE StudentChoices"
                RunSqlAccessR(sqlString, -10, 0)
            End If
            sqlString = "SELECT * INTO StudentChoices FROM StudentChoices_bak"
            RunSqlAccessR(sqlString, -10, 0)
            sqlString = "DROP TABLE StudentChoices_bak"
            RunSqlAccessR(sqlString, -10, 0)
        End If
    End Sub
End Class
