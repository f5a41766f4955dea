Imports Microsoft.Win32

Partial Module MyModule

    Function GetRightTmSynd(TN As String, dt As Date, ts As String)
        Dim sql As String = "SELECT [AWId], [FirstTeacher], [FirstTmSynd], [SecondTeacher], [SecondTmSynd], [AWWeekOddEven] FROM [tblAlternateWeeks] WHERE (FirstTeacher='" & Replace(TN, "'", "''") & "' OR SecondTeacher='" & Replace(TN, "'", "''") & "') AND (FirstTmSynd='" & Replace(ts, "'", "''") & "' OR SecondTmSynd='" & Replace(ts, "'", "''") & "') AND AWLocked=1"
        Dim dt1 As DataTable = RunSqlAccessR(sql)
        ' Week numbers start on Sunday, with week 1 the week containing 1 January, so the parity
        ' depends on both choices.
        Dim w1 As Integer = DatePart(DateInterval.WeekOfYear, dt, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
        ' Week parity decides the swap; for example, week 3 gives 1 and week 4 gives 0.
        Dim w As Integer = w1 Mod 2
        If dt1.Rows.Count > 0 Then
            ' Only the first matching pair is checked, and it is used only in the week whose
            ' parity matches AWWeekOddEven.
            If dt1.Rows(0)("AWWeekOddEven") = w Then
                ' The caller's class is swapped for the partner's class in the pair.
                If dt1.Rows(0)("FirstTmSynd") = ts Then
                    'δάσκαλος 1
                    Return dt1.Rows(0)("SecondTmSynd") 'επιστρέφει τον δεύτερο
                Else
                    'δάσκαλος 2
                    Return dt1.Rows(0)("FirstTmSynd") 'επιστρέφει τον πρώτο
                End If
            Else
                ' In the other week, or with no locked pair, the class is returned unchanged.
                Return ts
            End If
        Else
            Return ts
        End If
    End Function

    Public Function LicenseCode() As Integer
        Dim str1 = "SELECT * FROM tblLicense;"
        Dim dt As DataTable = RunSqlAccessR(str1)
        If dt.Rows.Count > 0 Then
            Dim licensee As String = dt.Rows(0)("Licensee")
            Dim secKey As String = dt.Rows(0)("SecurityKey")
            Dim licCode As String = dt.Rows(0)("LicenseCode")
            Dim validUntil = CDate(dt.Rows(0)("ValiUntil"))
            ' The key is rebuilt from the licensee, the code and the date as yyyy/MM/dd, so
            ' changing any of them fails the check.
            Dim s As String = Encrypt(licensee, licensee & licCode & validUntil.ToString("yyyy/MM/dd"))
            If s = secKey Then
                Return CInt(licCode)
            Else
                Return -1
            End If

        End If

        ' An empty tblLicense gives -1, the same as a key mismatch.
        Return -1
    End Function

    Function DecideOrario(dt As Date) As Integer 'to return the right schedule size as the number of periods
        Dim s As String = "EXEC DecideOrario"
        Dim dt1 As DataTable = RunSqlAccessR(s)
        'Set default values for Orario7 and Orario
        Dim x As Integer
        Dim Orario As String(,)

        Dim temp As String(), ds() As String, days8 As String()
        ' This holds 7 periods; each "start-end" entry of per7 fills one row, and an eighth entry
        ' would overflow it.
        Dim Orario7 As String(,) = New String(6, 1) {}
        x = 0 'counter for 7th class

        ' Only the first row returned by DecideOrario is read.
        temp = Split(dt1.Rows(0).Item("per7"), ";")
        For Each periodEntry As String In temp
            ds = Split(periodEntry, "-")
            Orario7(x, 0) = ds(0)
            Orario7(x, 1) = ds(1)
            x = x + 1
        Next

        Dim Orario8 As String(,) = New String(7, 1) {}
        x = 0
        temp = Split(dt1.Rows(0).Item("per8"), ";")
        For Each periodEntry As String In temp
            ds = Split(periodEntry, "-")
            Orario8(x, 0) = ds(0)
            Orario8(x, 1) = ds(1)
            x = x + 1
        Next


        days8 = Split(dt1.Rows(0).Item("days8"), ";")
        ' The 8-period schedule is used only on days listed in days8.
        If days8.Contains(CStr(GetDayNameByDate(dt))) Then
            Orario = Orario8
        Else
            Orario = Orario7
        End If

        ' Length counts every cell, so a 7x2 array gives 14/2 = 7, even if per7 has fewer entries.
        Return Int(Orario.Length / 2) '8 or 7 depending on the day of the week
    End Function

    Public Sub OpenVK()
    End Sub
    Public Sub CloseVK()
    End Sub
    Public Function IsWin8_orhigher() As Boolean
        Dim s As String = System.Environment.OSVersion.ToString
        Dim verTen As New System.Version(6, 2, 9200, 0)
        IsWin8_orhigher = False
        If System.Environment.OSVersion.Platform = PlatformID.Win32NT And System.Environment.OSVersion.Version >= verTen Then
            IsWin8_orhigher = True
        End If
        Return IsWin8_orhigher
    End Function

    Public Function IsKeyboardAttached() As Boolean
        Return False
    End Function
    Public Function GetYTClasses() As List(Of String)
        'This will return all YT classes for a specific teacher
        Dim sql As String
        Dim userPriv As Integer = UserPrivilages()
        Dim YTclasses As New List(Of String)
        Dim dt As DataTable

        ' Privilege 2 or lower sees every class that has student choices.
        If userPriv <= 2 Then 'Sysdhmos 3 check
            sql = "SELECT DISTINCT([Class]) AS Τμήμα FROM [Students] Join StudentChoices ON Students.StudentID=StudentChoices.StudentID WHERE Class<>'' ORDER BY Class"
        Else
            sql = "Select DISTINCT([dtClass]) AS Τμήμα FROM tblExtraDuties WHERE dtApproved=1 and dtTeacherName='" & Replace(TeacherName, "'", "''") & "' and (dtType=2 or dtType=3 or dtType=5) ORDER BY dtClass"
        End If

        dt = RunSqlAccessR(sql)
        For Each row As DataRow In dt.Rows
            YTclasses.Add(row("Τμήμα"))
        Next

        'Check if ManageAbsence "sees" all Classes for YT.
        'Check in the settings if ManageAbsence "sees" all YTs (no expection)
        'If there is "Sea's" YT and the class does not exist in the YTs list where the "sea" is registered as YT
        'Then it will be added in the list of YTs
        sql = "SELECT AllowSeaToViewAllClasses FROM Settings" 'Επιτρέπεται στη θάλασσα να βλέπει τα τμήματα ΥΤ και όχι μόνο αυτά που είναι επιφορτισμένος
        dt = RunSqlAccessR(sql)
        Dim AllowSeaToViewAllClasses As Boolean = False
        ' A null setting counts as not allowed.
        If IsDBNull(dt.Rows(0)("AllowSeaToViewAllClasses")) = False Then
            If CBool(dt.Rows(0)("AllowSeaToViewAllClasses")) Then AllowSeaToViewAllClasses = True
        End If
        If AllowSeaToViewAllClasses Then
            sql = "Select DISTINCT([dtClass]) AS Τμήμα FROM tblExtraDuties WHERE dtApproved=1 and dtTeacherName='" & Replace(TeacherName, "'", "''") & "' and (dtType=5) ORDER BY dtClass"
            dt = RunSqlAccessR(sql)
            ' A teacher gets all type-5 classes only after having at least one approved type-5
            ' duty.
            If dt.Rows.Count > 0 Then
                sql = "Select DISTINCT([dtClass]) AS Τμήμα FROM tblExtraDuties WHERE dtApproved=1 and (dtType=5) ORDER BY dtClass"
                dt = RunSqlAccessR(sql)
                For Each row As DataRow In dt.Rows 'Check each class existing in tblExtraDuties (type=5) if it is not in YTclasses then it will be added in the list of YTs
                    ' Contains stops duplicates.
                    If YTclasses.Contains(row("Τμήμα")) = False Then YTclasses.Add(row("Τμήμα"))
                Next
                ' Added classes go to the end, so the list is sorted again.
                YTclasses.Sort()
            End If
        End If

        Return YTclasses
    End Function

End Module
