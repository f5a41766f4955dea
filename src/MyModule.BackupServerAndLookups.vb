' Provides shared helpers for several separate jobs: mapping and unmapping a network drive,
' loading the central server's connection values, listing students who have a test, reading
' plan-day settings, checking the school year, naming this computer's usual teacher or room,
' probing a TCP port, validating email addresses and finding the principal. The methods do not
' call each other. They share module-level fields, the in-memory tables (Students_,
' StudentChoices_, tblDeclareTest_, Settings_) and the query helper RunSqlAccessR.
' GetMyServerCredentials must run before anything reads the fields it fills.
Imports System.Data.OleDb
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Data.SqlClient
Imports System.Management
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports System.Globalization
Imports System.Text.RegularExpressions

Partial Module MyModule
    ''' <summary>
    ''' Maps drive L: to the share at Path through a hidden net.exe, using the given account, and
    ''' the mapping does not persist. The wait is capped at two seconds and no exit code is read, so
    ''' the drive may not be ready, or may have failed, when this returns.
    ''' </summary>
    Public Sub ConnectToBuckUpServer(Path As String, UserName As String, Pass As String)
        Dim psiNet As New ProcessStartInfo("net.exe", "use L: " & Path & " /USER:" & UserName & " " & Pass & " /persistent:no") With {
             .WindowStyle = ProcessWindowStyle.Hidden}
        Process.Start(psiNet).WaitForExit(2000)
    End Sub
    ''' <summary>
    ''' Removes the L: mapping made by ConnectToBuckUpServer; /yes answers net.exe's confirmation
    ''' prompt, which the hidden window could not show.
    ''' </summary>
    Public Sub EndConnectToBuckUpServer()
        Dim psiNet As New ProcessStartInfo("net.exe", "use L: /delete /yes") With {
             .WindowStyle = ProcessWindowStyle.Hidden}
        Process.Start(psiNet).WaitForExit(2000)
    End Sub
    ''' <summary>
    ''' Fills IC_Public_A, IC_Public_B, UID_Public, PSW_Public, DS_Public and IP_Public by passing
    ''' each ciphertext with its own key to Decrypt.
    ''' </summary>
    Public Sub GetMyServerCredentials()
        IC_Public_A = Decrypt("fHWoKzD+BEtbkU9LVO0cow==", "VPuTZQYaX979LxmMVGhbLw==")
        IC_Public_B = Decrypt("0t9Uc58Smjs=", "pWq0YulCpQA=")
        UID_Public = Decrypt("bzuMFc1CZeGh+fqwpicmCCfOVI1jLu2g", "8zGpmNhPB46qUwUEA9hAXvJl32BawPOr")
        PSW_Public = Decrypt("/ySPtoLQubsNkmFgmTwPEDtND9vPhFit", "eFTn/1XA+1TvLOp2rMV12PJl32BawPOr")
        DS_Public = Decrypt("IG7nXSEjIo+477Ahz0AA3/IUpwKb7zawBqg5YqdKwBE=", "0kK6e32gxh0QbL6YpCq8m9NyeSZB3Gyl21KDfoOwfkM=")
        ' A DS_Public setting, when given, replaces the built-in central server.
        If My.Settings.DS_Public <> "" Then DS_Public = My.Settings.DS_Public
        IP_Public = Decrypt("X3cKRm3UASzrruYsh7TjMw==", "0kK6e32gxh3XhtCOgWrwvg==")
        Dim K As String = Encrypt("203.0.113.10,1433\SQLEXPRESS", "ENCRYPTION_KEY_PLACEHOLDER")
        Dim x As String = Encrypt("203.0.113.10,1433\SQLEXPRESS", K)


    End Sub
    ''' <summary>
    ''' Returns a one-column "AM" table of students whose class, or one of whose choices, has a test
    ''' declared within the inclusive date range MinMaxDates(0)–(1) and the inclusive period range
    ''' MinMaxPeriods(0)–(1); both arrays need at least two elements.
    ''' </summary>
    Public Function StudentsWhoHaveTest(MinMaxDates() As Date, MinMaxPeriods() As Integer, Optional ActivityID As Integer = -1)
        ' Comparing against .Date drops the time of day from the bounds; duplicates in the class
        ' list are harmless because it is used only through Contains.
        Dim getClasses = (From tblDeclareTest In tblDeclareTest_
                            Where tblDeclareTest("tstTestDate") >= MinMaxDates(0).Date AndAlso tblDeclareTest("tstTestDate") <= MinMaxDates(1).Date AndAlso tblDeclareTest("tstPeriod") >= MinMaxPeriods(0) AndAlso tblDeclareTest("tstPeriod") <= MinMaxPeriods(1)).Select(Function(tblDeclareTest) tblDeclareTest("tstTmSynd")).ToList
        Dim getClasses2 = (From Student In Students_ Join tblDeclareTest In tblDeclareTest_ On Student("Class") Equals tblDeclareTest("tstTmSynd")
                           Where getClasses.Contains(tblDeclareTest("tstTmSynd")) Select Student("Class")).Distinct.ToList
        Dim getStudents = (From Students In Students_
                           Where getClasses.Contains(Students("Class"))).Select(Function(Students) Students("StudentID")).ToList

        Dim allStudentAMs = (From Students In Students_ Group Join StudentChoices In StudentChoices_ On Students("StudentID") Equals StudentChoices("StudentID") Into Group From StudentChoice In Group.DefaultIfEmpty() Order By Students("LastName"), Students("FirstName") Select Right(Students("AM"), AM_Length)).Distinct.ToList
        ' Reaches students through their choice rows, so a student outside a tested class still
        ' counts when they chose it.
        Dim getStudents2 = (From StudentChoices In StudentChoices_
                           Where getClasses.Contains(StudentChoices("Choice"))).Select(Function(StudentChoices) StudentChoices("StudentID")).ToList
        ' OrElse keeps one entry per Students_ row even when a student qualifies both ways; e.g.
        ' class A and choice B both tested still yields that student once. Each AM is cut to its
        ' last AM_Length characters.
        Dim getStudents3 = (From Students In Students_
                          Where getStudents.Contains(Students("StudentID")) OrElse getStudents2.Contains(Students("StudentID"))).Select(Function(Students) Right(Students("AM"), AM_Length))

        Dim dt As New DataTable
        ' The column is Int32 while the AMs are strings, so each assignment converts; "0123" is
        ' stored as 123, and the trimmed AM must be numeric text.
        dt.Columns.Add("AM", System.Type.GetType("System.Int32"))
        ' The query is only evaluated here. It selects students whose class or choice has a test
        ' declared between the two dates and the two periods.
        For Each itm As String In getStudents3
            Dim row As DataRow = dt.NewRow()
            row("AM") = itm
            dt.Rows.Add(row)
        Next
        Dim Skk As Boolean = False
        Return dt
    End Function

    ''' <summary>
    ''' Days before a declared test's DateFrom and after its DateTo that FrmExcusePermit still
    ''' counts as the test's days: Days_Plan_Before and Days_Plan_After of the Settings row the
    ''' program keeps in Settings_ (FrmExcusePermit asks for them for each test it compares), a
    ''' NULL giving 0.
    ''' </summary>
    Public Function Days_Plan_Before_Obj() As Integer
        ' Reads only row 0 of Settings_, so that table needs at least one row.
        If IsDBNull(Settings_.Rows(0)("Days_Plan_Before")) Then Return 0
        Return Settings_.Rows(0)("Days_Plan_Before")
    End Function
    Public Function Days_Plan_After_Obj() As Integer
        If IsDBNull(Settings_.Rows(0)("Days_Plan_After")) Then Return 0
        Return Settings_.Rows(0)("Days_Plan_After")
    End Function


#Region "WareHouse"
    ''' <summary>
    ''' Returns True only when Settings.SchoolYear, with spaces removed, equals "Y-Y+1" for the
    ''' server date's school year, which starts in August. For example, March 2025 expects
    ''' "2024-2025" and September 2025 expects "2025-2026". A NULL SchoolYear gives False.
    ''' </summary>
    Public Function ThisIsCurrentYear()
        Dim SQLStr As String = "SELECT * FROM Settings"
        ' Only the first row is read; an empty Settings table would fail on tblLocal(0).
        Dim tblLocal As DataTable = RunSqlAccessR(SQLStr, -10, 0)


        If Not IsDBNull(tblLocal(0)("SchoolYear")) Then
            Dim Year As String = tblLocal(0)("SchoolYear")
            Year = Replace(Year, " ", "")


            Dim NowOnline3 As Date = Nothing
            NowOnline3 = GetDateTimeFromSQLServer()
            Dim YearOfSchool As Integer = NowOnline3.Year
            If NowOnline3.Month >= 8 And NowOnline3.Month <= 12 Then


            Else
                YearOfSchool = YearOfSchool - 1
            End If


            If Not Year = CStr(YearOfSchool) & "-" & CStr(YearOfSchool + 1) Then
                Return False
            Else
                Return True
            End If

        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Looks up this machine's usage counts by its hardware ID and reads only the first row. The
    ''' teacher wins when used more than 25 times, otherwise the room when used more than 10 times.
    ''' Example: teacher 20 and room 15 give the room, with showingownwer False. If neither passes,
    ''' OwnerOrLocation stays "" and showingownwer keeps the caller's value.
    ''' </summary>
    Public Sub GetOwnerOrLocation(ByRef OwnerOrLocation As String, ByRef showingownwer As Boolean)
        Dim HDDSerialNum As String = FrmLogin.GetUniqueHardwareID()
        OwnerOrLocation = ""

        ' Doubling quotes keeps the ID inside the N'' literal.
        Dim SQLStr As String = "EXEC SelectComputerUsers N'" & Replace(HDDSerialNum, "'", "''") & "'"
        Dim tblLocal As DataTable = RunSqlAccessR(SQLStr, -10, 0)

        Dim MostCurrentRoom As String = ""
        Dim MostUsedRoomCount As Integer = 0

        Dim MostCurrentTeacher As String = ""
        Dim MostUsedTeacherCount As Integer = 0

        If tblLocal.Rows.Count > 0 Then
            MostCurrentRoom = tblLocal.Rows(0)("CurrentRoom")
            MostUsedRoomCount = tblLocal.Rows(0)("CurrentRoomCount")

            MostCurrentTeacher = tblLocal.Rows(0)("CurrentTeacher")
            MostUsedTeacherCount = tblLocal.Rows(0)("CurrentTeacherCount")
        End If

        If MostUsedTeacherCount > 25 Then
            OwnerOrLocation = MostCurrentTeacher
            showingownwer = True
        Else
            If MostUsedRoomCount > 10 Then
                OwnerOrLocation = MostCurrentRoom
                showingownwer = False
            End If
        End If


    End Sub
    ''' <summary>
    ''' Tries each resolved address in turn and returns True at the first that accepts a connection
    ''' within 1.5 s, so the worst case is 1.5 s per address. ErrMsg is rebuilt as a step-by-step
    ''' trace for display. DNS failures fall to the outer Catch.
    ''' </summary>
    Public Function checkport(hostname As String, portno As Integer, ByRef ErrMsg As String) As Boolean
        ErrMsg = ""
        Try
            ErrMsg &= "Resolving hostname: " & hostname & vbCrLf
            Dim addresses = Dns.GetHostAddresses(hostname)

            If addresses Is Nothing OrElse addresses.Length = 0 Then
                ErrMsg &= "No IP addresses found for host"
                Return False
            End If

            ' Προτεραιότητα σε IPv4
            Dim sorted = addresses.OrderBy(Function(a) If(a.AddressFamily = AddressFamily.InterNetwork, 0, 1)).ToList()

            For Each addr In sorted
                ErrMsg &= "Trying " & hostname & " (" & addr.ToString() & ")" & vbCrLf

                Try
                    Using client As TcpClient = New TcpClient()
                        Dim iar As IAsyncResult = client.BeginConnect(addr, portno, Nothing, Nothing)
                        ' On timeout the pending connect is abandoned; leaving the Using block
                        ' through Continue For still disposes the client.
                        Dim success As Boolean = iar.AsyncWaitHandle.WaitOne(1500)

                        If Not success Then
                            ErrMsg &= " → Timeout" & vbCrLf
                            Continue For
                        End If

                        ' EndConnect raises a connection error such as refusal; the inner Catch
                        ' logs it and the loop moves on to the next address.
                        client.EndConnect(iar)
                        ErrMsg &= " → Connected OK" & vbCrLf
                        Return True
                    End Using
                Catch ex As Exception
                    ErrMsg &= " → Failed (" & ex.Message & ")" & vbCrLf
                End Try
            Next

            ErrMsg &= "No address responded on port " & portno
            Return False

        Catch ex As Exception
            ErrMsg &= "General error: " & ex.Message
            Return False
        End Try
    End Function
    Public Function IsValidEmail(email As String) As Boolean
        If String.IsNullOrWhiteSpace(email) Then Return False

        Try
            ' Κάνε match το domain μέρος (μετά το @) και μετατρέπεται σε punycode
            email = Regex.Replace(
            email,
            "(@)(.+)$",
            Function(match As Match)
                Dim idn As New IdnMapping()
                Dim punycodeDomain As String = idn.GetAscii(match.Groups(2).Value)
                Return match.Groups(1).Value & punycodeDomain
            End Function,
            RegexOptions.None
        )
        Catch ex As ArgumentException
            Return False
        End Try

        Try
            ' Απλός έλεγχος: κάτι@κάτι.κάτι
            Return Regex.IsMatch(
            email,
            "^[^@\s]+@[^@\s]+\.[^@\s]+$",
            RegexOptions.IgnoreCase
        )
        Catch ex As ArgumentException
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns approved privilege-2 users who also hold an approved type-16 extra duty, together
    ''' with that duty's dtClass. When none exist, it falls back to everyone holding such a duty.
    ''' The id column is userPMP in the first branch but PMP in the fallback.
    ''' </summary>
    Public Function getPrincipalName() As DataTable
        ' The IF EXISTS test repeats the first branch's query, so the two must change together.
        ' Duties whose dtTeacherName matches no Teachers.FullName drop out of both branches.
        Dim SQLStr As String = "IF EXISTS(
SELECT Set01.userLastName, Set01.userFirstName, Set02.dtClass FROM (
SELECT userPMP, userLastName, userFirstName, '' as dtClass
  FROM tblUsers WHERE userApproved=1 AND userPrivilages=2) AS Set01
  JOIN (
  SELECT PMP, userLastName, userFirstName, dtClass  FROM tblExtraDuties
  JOIN Teachers ON FullName=dtTeacherName
  JOIN tblUsers ON PMP=userPMP
  WHERE dtType=16 AND dtApproved=1) AS Set02 ON Set01.userPMP=Set02.PMP)
  BEGIN
  (
SELECT userPMP, Set01.userLastName, Set01.userFirstName, Set02.dtClass FROM (
SELECT userPMP, userLastName, userFirstName, '' as dtClass
  FROM tblUsers WHERE userApproved=1 AND userPrivilages=2) AS Set01
  JOIN (
  SELECT PMP, userLastName, userFirstName, dtClass  FROM tblExtraDuties
  JOIN Teachers ON FullName=dtTeacherName
  JOIN tblUsers ON PMP=userPMP
  WHERE dtType=16 AND dtApproved=1) AS Set02 ON Set01.userPMP=Set02.PMP)
  END
  ELSE
  BEGIN
  SELECT PMP, userLastName, userFirstName, dtClass  FROM tblExtraDuties
  JOIN Teachers ON FullName=dtTeacherName
  JOIN tblUsers ON PMP=userPMP
  WHERE dtType=16 AND dtApproved=1
  END"
        Dim tblLocal As DataTable = RunSqlAccessR(SQLStr, -10, 0)


        Return tblLocal
    End Function


#End Region

End Module
