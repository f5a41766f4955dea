' Loads a weekly timetable from an Excel workbook into the TimeTable table and resolves the
' logged-in user's teacher name and privilege level from the xGUID setting. It also holds helpers
' for DES/MD5 string encryption, mapping a network drive, and converting a 2D string array to text
' and back. Further helpers give Greek day names, add folder access rules and set focus on
' mouse-enter. Encrypt and Decrypt both set Key and Mode on the same DES object before each use,
' so their output depends only on the arguments given. Lookups go through RunSqlAccessR, while the
' Excel import and UserPrivilages read the in-memory copies in mdCopyTablesToPublicVar.
Option Explicit On
Imports System.Data.OleDb
Imports System.Globalization
Imports Microsoft.Office.Interop
Imports System.Windows.Forms.Application
Imports System.IO
Imports System.Security.AccessControl
Imports System.Security.Cryptography
Imports System.Text
Partial Module MyModule

    ''' <summary>
    ''' For each sheet row from 3 whose column 2 is not empty and whose column 1 matches a known
    ''' teacher's FullName, inserts 35 TimeTable rows. Columns 3 to 37 give five days of seven
    ''' periods; the subject comes from the teacher's row and the room from the row below it.
    ''' </summary>
    Private Sub CmdLoadTeacherProgramFromExcel()
        'Create DataTable to store results of Query
        Dim Fullname_ = (From Teachers In mdCopyTablesToPublicVar.Teachers_ Select Teachers("FullName"))
        ' This one-column table exists only so that column 1 of each sheet row can be matched
        ' against the teachers' full names.
        Dim parameters As New DataTable
        parameters.Columns.Add("FullName", Type.GetType("System.String"))

        'insert each parameter name into 'parameters' DataTable
        For Each name As Object In Fullname_
            Dim dr As DataRow

            dr = parameters.NewRow
            dr("FullName") = name
            parameters.Rows.Add(dr)

        Next

        Dim xlApp As Excel.Application = Nothing
        Dim xlWorkbook As Excel.Workbook = Nothing
        Dim wSheet As Excel.Worksheet = Nothing
        Dim xlRange As Excel.Range
        Dim sSql As String
        Dim iNumberOfRows As Integer
        Dim iNumberOfColumns As Integer
        Dim colCounter As Integer
        Dim rowCounter As Integer
        Dim startRowCounter As Integer
        Dim iCountPeriods As Integer
        Dim bFullNameFound As Boolean
        Dim di As DataRow
        Dim sDay As String
        Dim sClass As String
        Dim iFirstColumnOfWeeklyPeriods As Integer
        Dim iLastColumnOfWeeklyPeriods As Integer


        Try
            xlApp = New Excel.Application
            Dim appPath As String = Windows.Forms.Application.StartupPath
            ' Program.xlsx must sit in the application's startup folder, or Open throws and the
            ' catch block shows the error.
            xlWorkbook = xlApp.Workbooks.Open(appPath & "\Program.xlsx")
            wSheet = xlWorkbook.ActiveSheet
            ' The first sheet is read, whichever sheet is active.
            wSheet = xlWorkbook.Sheets(1)
            xlRange = wSheet.UsedRange
            iNumberOfRows = xlRange.Rows.Count
            ' All existing TimeTable rows are removed before any insert, so an error partway
            ' through leaves only the rows inserted so far.
            sSql = "DELETE * FROM TimeTable;"
            RunSqlAccessR(sSql, -10, 0)
            For startRowCounter = 3 To iNumberOfRows
                If wSheet.Cells(startRowCounter, 2).value <> "" Then
                    bFullNameFound = False
                    For Each di In parameters.Rows
                        If wSheet.Cells(startRowCounter, 1).value = di("FullName") Then
                            bFullNameFound = True
                            Exit For
                        End If
                    Next

                    If bFullNameFound Then
                        sDay = Nothing
                        iCountPeriods = 0
                        ' Seven columns per weekday: 3–9 is Monday, 10–16 Tuesday, and so on up to
                        ' Friday at 31–37.
                        For colCounter = 3 To 37
                            Select Case colCounter
                                Case 3 To 9
                                    sDay = "Δευτέρα"
                                Case 10 To 16
                                    sDay = "Τρίτη"
                                Case 17 To 23
                                    sDay = "Τετάρτη"
                                Case 24 To 30
                                    sDay = "Πέμπτη"
                                Case 31 To 37
                                    sDay = "Παρασκευή"
                            End Select
                            ' Takes the text of the cell below up to and including the space of "
                            ' /". For example, "B2 / Lab" gives InStr 4 and so "B2 ", and a cell
                            ' without " /" gives InStr 0 and an empty string.
                            sClass = Left(wSheet.Cells(startRowCounter + 1, colCounter).value, InStr(wSheet.Cells(startRowCounter + 1, colCounter).value, " /"))
                            ' The period number repeats 1 to 7 within each day: column 10 gives
                            ' (10-3) Mod 7 + 1 = 1 and column 16 gives 7. Double quotes in cell
                            ' text are doubled so they stay inside the quoted Access literals.
                            sSql = "INSERT INTO TimeTable (TeacherName, [Day], Period, TmSynd, Room) SELECT """ & Replace(CStr(wSheet.Cells(startRowCounter, 1).value), """", """""") & """, """ & sDay & """, " & (colCounter - 3) Mod 7 + 1 & ", """ & Replace(CStr(wSheet.Cells(startRowCounter, colCounter).value), """", """""") & """, """ & Replace(sClass, """", """""") & """;"
                            RunSqlAccessR(sSql, -10, 0)
                            iCountPeriods += 1

                        Next
                    End If
                End If
            Next
        Catch ex As Exception
            ' Err still holds the caught exception here, so its description and number are what
            ' the user sees.
            MsgBox(Err.Description, MsgBoxStyle.Critical, "Error: " & Err.Number)
        Finally
            ' COM objects are released from the inside out: sheet, workbook closed unsaved, the
            ' workbooks collection, then Excel itself after Quit. GC.Collect then lets the
            ' remaining runtime wrappers be finalized.
            NAR(wSheet)
            If xlWorkbook IsNot Nothing Then xlWorkbook.Close(False)
            NAR(xlWorkbook)
            If xlApp IsNot Nothing Then
                xlApp.Workbooks.Close()
                NAR(xlApp.Workbooks)
                xlApp.Quit()
            End If
            NAR(xlApp)
            GC.Collect()
        End Try
        Return
    End Sub

    ''' <summary>
    ''' Releases one COM reference and ignores any failure, such as when o is Nothing. Setting o to
    ''' Nothing clears only this ByVal copy, not the caller's variable.
    ''' </summary>
    Private Sub NAR(ByVal o As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(o)
        Catch
        Finally
            o = Nothing
        End Try
    End Sub

    Public Sub SetKeyboardLanguageToGreek()
        Dim culInfo As New CultureInfo("el-GR")
        InputLanguage.CurrentInputLanguage = InputLanguage.FromCulture(culInfo)
    End Sub

    Public Sub SetKeyboardLanguageToEnglish()
        Dim culInfo As New CultureInfo("EN")
        InputLanguage.CurrentInputLanguage = InputLanguage.FromCulture(culInfo)
    End Sub

    ''' <summary>
    ''' Returns the administrator label when the user's userPMP is "00000". Otherwise it returns the
    ''' FullName of the teacher whose PMP equals that userPMP, provided the user's specialty is
    ''' listed in tblUserSpecialty. If nothing matches, it has the user re-enter their details and
    ''' restarts the application, returning Nothing.
    ''' </summary>
    Public Function GetTeacherName()
        Dim dt1 As DataTable
        Dim GetTeacherName_ As String = Nothing
        Dim sSql As String
        sSql = "SELECT tblUsers.userPMP FROM tblUsers WHERE (((tblUsers.xGUID)='" & Replace(My.Settings.xGUID, "'", "''") & "'));"
        dt1 = CType(RunSqlAccessR(sSql, -10, 0), DataTable)
        If dt1.Rows.Count > 0 Then
            If dt1.Rows(0)("userPMP") = "00000" Then
                'checks if login is from system administrator
                Return "Διαχεριστής Συστήματος"
            End If
        End If
        ' Teachers with an empty PMP are excluded, so a user whose userPMP is empty never matches.
        sSql = "SELECT FullName FROM Teachers WHERE (PMP <> '') AND (PMP IN (SELECT userPMP FROM tblUsers WHERE (xGUID = '" & Replace(My.Settings.xGUID, "'", "''") & "'  AND userSpecialty IN (SELECT UserSpecialty FROM tblUserSpecialty))))"
        dt1 = CType(RunSqlAccessR(sSql, -10, 0), DataTable)
        If dt1.Rows.Count > 0 Then
            Return CType(dt1.Rows(0)("FullName"), String)
        Else
            'φαίνεται όταν υπάρξουν αλλαγές στα δεδομένα και ανανεωθεί η βάση δεδομένων
            MsgBox("Λόγω αλλαγών στη βάση δεδομένων πρέπει να συμπληρώσετε ξανά τον αριθμό μητρώου σας.", MsgBoxStyle.Critical, "Αλλαγές στη βάση δεδομένων")
            sSql = "SELECT * FROM tblUsers WHERE xGUID='" & Replace(My.Settings.xGUID, "'", "''") & "';"
            dt1 = CType(RunSqlAccessR(sSql, -10, 0), DataTable)
            Dim DefaultNumberOfClasses As String
            Dim iUserPrivilages As Integer
            ' Despite its name, this keeps the old userPMP so it can be restored if the dialog
            ' leaves it empty.
            DefaultNumberOfClasses = CType(dt1.Rows(0)("userPMP"), String)
            frmPersonalSettings.txtUserName.Text = CType(dt1.Rows(0)("UserName"), String)
            frmPersonalSettings.txtUserLastName.Text = CType(dt1.Rows(0)("userLastName"), String)
            frmPersonalSettings.txtUserFirstName.Text = CType(dt1.Rows(0)("userFirstName"), String)
            frmPersonalSettings.txtRePassword.Text = UserPassword
            frmPersonalSettings.txtPassword.Text = UserPassword
            frmPersonalSettings.cmbUserSpecialty.Text = CType(dt1.Rows(0)("userSpecialty"), String)
            frmPersonalSettings.txtTeMobile.Text = CType(dt1.Rows(0)("TeMobile"), String)
            frmPersonalSettings.txtuserEmail.Text = CType(dt1.Rows(0)("userEmail"), String)
            frmPersonalSettings.txtYPPANemail.Text = CType(dt1.Rows(0)("YPPANemail"), String)
            iUserPrivilages = CType(dt1.Rows(0)("userPrivilages"), Integer)
            dt1 = New DataTable
            dt1.Columns.Add("Θέση", Type.GetType("System.String"))
            dt1.Columns.Add("Κωδικός", Type.GetType("System.Int32"))
            ' The keys are the privilege codes that the disabled combo shows as the user's
            ' position, so the user sees it but cannot change it.
            Dim dic As New Dictionary(Of Integer, String)
            dic.Add(5, "Καθηγητής")
            dic.Add(4, "Βοηθός Διευθυντής")
            dic.Add(3, "Βοηθός Διευθυντής Α")
            dic.Add(2, "Διευθυντής")
            dic.Add(0, "Διαχειριστής")

            Dim de As KeyValuePair(Of Integer, String)
            For Each de In dic
                Dim dr As DataRow
                dr = dt1.NewRow
                dr("Θέση") = de.Value
                dr("Κωδικός") = de.Key
                dt1.Rows.Add(dr)
            Next
            With frmPersonalSettings.cmbPosition
                .DataSource = dt1
                .DisplayMember = "Θέση"
                .ValueMember = "Κωδικός"
                .SelectedValue = iUserPrivilages
                .Enabled = False
            End With
            ' userPMP is cleared before the dialog; if it is still empty afterwards, the dialog
            ' did not store a new one and the old value is written back.
            sSql = "UPDATE tblUsers SET userPMP = '' WHERE (((xGUID)='" & Replace(My.Settings.xGUID, "'", "''") & "'));"
            RunSqlAccessR(sSql, -10, 0)
            With frmPersonalSettings
                .ShowDialog()
                .Dispose()
            End With
            sSql = "SELECT * FROM tblUsers WHERE xGUID='" & Replace(My.Settings.xGUID, "'", "''") & "';"
            dt1 = CType(RunSqlAccessR(sSql, -10, 0), DataTable)
            If dt1.Rows(0)("userPMP") = "" Then
                sSql = "UPDATE tblUsers SET userPMP = '" & Replace(DefaultNumberOfClasses, "'", "''") & "' WHERE (((xGUID)='" & Replace(My.Settings.xGUID, "'", "''") & "'));"
                RunSqlAccessR(sSql, -10, 0)
            End If

            MsgBox("Η εφαρμογή θα επανεκκινήσει για να εφαρμοστούν οι αλλαγές.", MsgBoxStyle.Information, "Αλλαγές στη βάση δεδομένων")
            ' The main form is closed and a fresh copy of the executable is started so the new
            ' details take effect.
            frmMain.Close()
            Process.Start("Melvirel.exe")
        End If
        Return GetTeacherName_
    End Function

    Sub ConnectToRemoteServer()
        ' The drive target is everything before the last backslash of the decrypted database path.
        ' For example, "\\srv\data\db.accdb" gives position 11 and "\\srv\data". A path with no
        ' backslash gives 0, and Left with -1 throws.
        Dim mapnameposition As Integer = InStrRev(Decrypt(My.Settings.DatabasePath, "ENCRYPTION_KEY_PLACEHOLDER"), "\")
        Dim mapdrivename As String = Left(Decrypt(My.Settings.DatabasePath, "ENCRYPTION_KEY_PLACEHOLDER"), mapnameposition - 1)

        ' Maps the folder to K: for this session only, with the decrypted user name and password
        ' as net use arguments.
        Dim startinfo As New ProcessStartInfo("net.exe", "use " & "K: " & mapdrivename & " /USER:" & Decrypt(My.Settings.ServerUserName, "ENCRYPTION_KEY_PLACEHOLDER") & " " & Decrypt(My.Settings.ServerPassword, "ENCRYPTION_KEY_PLACEHOLDER") & " /persistent:no")
        startinfo.WindowStyle = ProcessWindowStyle.Hidden
        ' Waits at most two seconds for net.exe, then goes on whether or not the mapping finished.
        Process.Start(startinfo).WaitForExit(2000)
    End Sub

    Sub EndConnectToRemoteServer()
        ' Removes the K: mapping without asking for confirmation.
        Dim startinfo As New ProcessStartInfo("net.exe", "use K: /delete /yes")
        startinfo.WindowStyle = ProcessWindowStyle.Hidden
        Process.Start(startinfo).WaitForExit(2000)
    End Sub

    ''' <summary>
    ''' Returns the 16-byte MD5 of the ASCII bytes; characters outside ASCII become "?" first, so
    ''' different non-ASCII keys can hash alike.
    ''' </summary>
    Public Function MD5Hash(ByVal value As String) As Byte()
        Return MD5.ComputeHash(ASCIIEncoding.ASCII.GetBytes(value))
    End Function
    Public Function Encrypt(ByVal stringToEncrypt As String, ByVal key As String) As String
        ' ECB with a fixed key turns the same plaintext into the same Base64 text every time.
        ' LicenseCode depends on this when it compares a rebuilt key with the stored one.
        DES.Key = MD5Hash(key)
        DES.Mode = CipherMode.ECB
        Dim buffer As Byte() = ASCIIEncoding.ASCII.GetBytes(stringToEncrypt)
        Return Convert.ToBase64String(DES.CreateEncryptor().TransformFinalBlock(buffer, 0, buffer.Length))
    End Function
    ''' <summary>
    ''' Any failure, such as text that is not Base64 or a wrong key, yields Nothing instead of an
    ''' exception.
    ''' </summary>
    Public Function Decrypt(ByVal encryptedString As String, ByVal key As String) As String
        Try
            DES.Key = MD5Hash(key)
            DES.Mode = CipherMode.ECB
            Dim buffer As Byte() = Convert.FromBase64String(encryptedString)
            Return ASCIIEncoding.ASCII.GetString(DES.CreateDecryptor().TransformFinalBlock(buffer, 0, buffer.Length))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Filters the in-memory users by the xGUID setting, copies the matches into a table and
    ''' returns the first match's userPrivilages. No match or any other error returns 10, which
    ''' GetYTClasses treats as above 2, the narrower access.
    ''' </summary>
    Function UserPrivilages() As Integer
        Dim dt1 As DataTable

        Try
            Dim users = (From tblUsers In mdCopyTablesToPublicVar.tblUsers_ Where tblUsers("xGUID") = My.Settings.xGUID Select tblUsers)
            dt1 = New DataTable
            dt1.Columns.Add("UsersID", Type.GetType("System.Int32"))
            dt1.Columns.Add("UserName", Type.GetType("System.String"))
            dt1.Columns.Add("userFirstName", Type.GetType("System.String"))
            dt1.Columns.Add("userLastName", Type.GetType("System.String"))
            dt1.Columns.Add("userPMP", Type.GetType("System.String"))
            dt1.Columns.Add("userSpecialty", Type.GetType("System.String"))
            dt1.Columns.Add("userPassword", Type.GetType("System.String"))
            dt1.Columns.Add("userPrivilages", Type.GetType("System.Int32"))
            dt1.Columns.Add("userApproved", Type.GetType("System.Boolean"))
            dt1.Columns.Add("xGUID", Type.GetType("System.String"))
            For Each user As DataRow In users
                Dim dr As DataRow
                dr = dt1.NewRow
                dr("UsersID") = user("UsersID")
                dr("UserName") = user("UserName")
                dr("userFirstName") = user("userFirstName")
                dr("userLastName") = user("userLastName")
                dr("userPMP") = user("userPMP")
                dr("userSpecialty") = user("userSpecialty")
                dr("userPassword") = user("userPassword")
                dr("userPrivilages") = user("userPrivilages")
                dr("userApproved") = user("userApproved")
                dr("xGUID") = user("xGUID")
                dt1.Rows.Add(dr)
            Next
            Return CInt(dt1.Rows(0)("userPrivilages"))
        Catch
            Return 10
        End Try
    End Function

    ''' <summary>
    ''' Joins cells with "@" and rows with a new line. For example,
    ''' {{"08:00","08:45"},{"08:50","09:35"}} becomes "08:00@08:45" then "08:50@09:35". Cells that
    ''' contain "@" or a new line do not split back the same way.
    ''' </summary>
    Public Function TwoDimensionalArrayToString(array As String(,)) As String
        Dim builder As New StringBuilder
        For i = 0 To array.GetUpperBound(0)
            If i > 0 Then builder.AppendLine()
            For j = 0 To array.GetUpperBound(1)
                If j > 0 Then builder.Append("@")
                builder.Append(array(i, j))
            Next
        Next
        Return builder.ToString
    End Function

    ''' <summary>
    ''' The column count comes from the first line only. A later line with more fields throws, and
    ''' one with fewer leaves Nothing in the remaining cells. Empty text gives a 1x1 array holding
    ''' an empty string.
    ''' </summary>
    Public Function StringToTwoDiensionalStringArray(text As String) As String(,)
        Dim array As String(,) = Nothing
        Dim lines = text.Split(New String() {Environment.NewLine},
                               StringSplitOptions.None)
        For i = 0 To lines.GetUpperBound(0)
            Dim row As String() = lines(i).Split("@"c)
            If i = 0 Then ReDim array(lines.GetUpperBound(0), row.GetUpperBound(0))
            For j = 0 To row.GetUpperBound(0)
                array(i, j) = row(j)
            Next
        Next
        Return array
    End Function

    Public Function GetDayNameByDate(ByVal dat As Date)
        Dim DayNameArray() As String
        Dim intDayOfWeek As Integer
        Dim myCI As New Globalization.CultureInfo("el-Gr", True)
        Dim d As Date

        ' Passing the date through its short-date string drops the time part; it relies on the
        ' current culture parsing its own format back.
        d = CType(dat.ToShortDateString, Date)
        intDayOfWeek = Weekday(d, FirstDayOfWeek.Sunday)

        ' Weekday with Sunday first gives 1 to 7, while DayNames starts at Sunday with index 0,
        ' hence the minus one. DecideOrario compares this Greek name with its days8 list.
        DayNameArray = myCI.DateTimeFormat.DayNames
        ' return the name of the day
        Return DayNameArray(intDayOfWeek - 1)
    End Function


    ' The path specified in filepath is added an access rule for a user or group specified in username with
    'a folder permission specified by power.
    Public Sub AddFileSecurity(ByVal filePath As String, ByVal username As String, ByVal power As String)
        ' Get a FileSecurity object that represents the 
        ' current security settings.
        Dim FileSecurity As DirectorySecurity
        ' FullControl and Write each add three rules: one for the folder itself, one inherited by
        ' files only and one inherited by subfolders only. ReadOnly and Modify add one rule with
        ' no inheritance flags, so it covers the folder alone. Any other power string changes
        ' nothing, and errors are silently ignored.
        Dim FolderInfo As DirectoryInfo
        Try
            FolderInfo = New DirectoryInfo(filePath)
            FileSecurity = FolderInfo.GetAccessControl() ' Add the FileSystemAccessRule to the security settings.

            Select Case power
                Case "FullControl"
                    FileSecurity.AddAccessRule _
                        (New FileSystemAccessRule(username,
                        FileSystemRights.FullControl,
                        InheritanceFlags.ObjectInherit,
                        PropagationFlags.InheritOnly,
                        AccessControlType.Allow))
                    FileSecurity.AddAccessRule _
                        (New FileSystemAccessRule(username,
                        FileSystemRights.FullControl,
                        InheritanceFlags.None,
                        PropagationFlags.None,
                        AccessControlType.Allow))
                    FileSecurity.AddAccessRule _
                        (New FileSystemAccessRule(username,
                        FileSystemRights.FullControl,
                        InheritanceFlags.ContainerInherit,
                        PropagationFlags.InheritOnly,
                        AccessControlType.Allow))
                Case "ReadOnly"
                    FileSecurity.AddAccessRule _
                        (New FileSystemAccessRule(username,
                    FileSystemRights.Read,
                    AccessControlType.Allow))
                Case "Write"
                    FileSecurity.AddAccessRule _
                        (New FileSystemAccessRule(username,
                    FileSystemRights.Write,
                    InheritanceFlags.ContainerInherit,
                    PropagationFlags.InheritOnly,
                    AccessControlType.Allow))
                    FileSecurity.AddAccessRule _
                        (New FileSystemAccessRule(username,
                    FileSystemRights.Write,
                        InheritanceFlags.None,
                    PropagationFlags.None,
                    AccessControlType.Allow))
                    FileSecurity.AddAccessRule _
                        (New FileSystemAccessRule(username,
                    FileSystemRights.Write,
                        InheritanceFlags.ObjectInherit,
                    PropagationFlags.InheritOnly,
                    AccessControlType.Allow))

                Case "Modify"
                    FileSecurity.AddAccessRule _
                    (New FileSystemAccessRule(username,
                    FileSystemRights.Modify,
                    AccessControlType.Allow))
            End Select

            ' Set the new access settings.

            FolderInfo.SetAccessControl(FileSecurity)


        Catch ex As Exception
            'any non-handled exception will pass silently
        End Try
    End Sub
    ''' <summary>
    ''' Walks the control tree recursively and hooks MouseEnter on every control except radio
    ''' buttons, text boxes, labels, buttons and check boxes; containers such as panels are hooked
    ''' as well as searched. Calling it twice on the same form adds the handler twice.
    ''' </summary>
    Sub SetSelect(ByVal AllCtrls As Windows.Forms.Control)
        Dim Ctrl As Windows.Forms.Control
        For Each Ctrl In AllCtrls.Controls
            If Not TypeOf Ctrl Is Windows.Forms.RadioButton And Not TypeOf Ctrl Is Windows.Forms.TextBox And Not TypeOf Ctrl Is Windows.Forms.Label And Not TypeOf Ctrl Is Windows.Forms.Button And Not TypeOf Ctrl Is Windows.Forms.CheckBox Then AddHandler Ctrl.MouseEnter, AddressOf Ctrl_MouseEnter
            If Ctrl.HasChildren Then SetSelect(Ctrl)
        Next
    End Sub

    Sub Ctrl_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The call is late-bound, so any control passed as sender takes focus when the mouse
        ' enters it.
        sender.Select()
    End Sub

End Module
