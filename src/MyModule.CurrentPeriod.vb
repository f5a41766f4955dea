' Maps a time of day to a numbered period of the timetable in FrmLogin.orario, whose rows each
' hold a start time in column 0 and an end time in column 1. Each call first passes the SQL Server
' time to FrmLogin.DecideOrario, then reads the table. Times are compared as zero-padded 24-hour
' "HH:mm" strings, whose ordinal order matches clock order. A first pass finds the period that
' contains the time, and a second pass assigns any gap between two periods to the later one.
Partial Module MyModule

    ''' <summary>
    ''' With no return type the function returns Object. Its value is an Integer from 1 to 7 or 8,
    ''' or 0 when tn falls before the first start, after the last end, or outside every range.
    ''' Seconds in tn are dropped by the formatting.
    ''' </summary>
    Function GetCurrentPeriod(ByVal tn As Date)
        FrmLogin.DecideOrario(GetDateTimeFromSQLServer)
        ' A length of 14 means seven start/end rows. Any other length takes the Else branch, which
        ' reads eight rows, so the table must then have at least eight.
        If FrmLogin.orario.Length = 14 Then
            Dim x As Integer
            ' Case ranges are inclusive and the first match wins, so a minute equal to one
            ' period's end and the next period's start counts as the earlier period.
            Select Case tn.ToString("HH:mm")
                Case CDate(FrmLogin.orario(0, 0)).ToString("HH:mm") To CDate(FrmLogin.orario(0, 1)).ToString("HH:mm") : x = 1
                Case CDate(FrmLogin.orario(1, 0)).ToString("HH:mm") To CDate(FrmLogin.orario(1, 1)).ToString("HH:mm") : x = 2
                Case CDate(FrmLogin.orario(2, 0)).ToString("HH:mm") To CDate(FrmLogin.orario(2, 1)).ToString("HH:mm") : x = 3
                Case CDate(FrmLogin.orario(3, 0)).ToString("HH:mm") To CDate(FrmLogin.orario(3, 1)).ToString("HH:mm") : x = 4
                Case CDate(FrmLogin.orario(4, 0)).ToString("HH:mm") To CDate(FrmLogin.orario(4, 1)).ToString("HH:mm") : x = 5
                Case CDate(FrmLogin.orario(5, 0)).ToString("HH:mm") To CDate(FrmLogin.orario(5, 1)).ToString("HH:mm") : x = 6
                Case CDate(FrmLogin.orario(6, 0)).ToString("HH:mm") To CDate(FrmLogin.orario(6, 1)).ToString("HH:mm") : x = 7
                ' Nothing for an Integer is 0, so the If below tests for 0.
                Case Else : x = Nothing
            End Select
            If x = Nothing Then
                ' Gap pass: a time between the end of row i and the start of row i+1 gives period
                ' i+2. For example, with periods 08:00–08:50 and 09:00–09:50, 08:55 misses the
                ' first pass and matches "08:50" To "09:00", giving 2.
                Select Case tn.ToString("HH:mm")
                    Case CDate(FrmLogin.orario(0, 1)).ToString("HH:mm") To CDate(FrmLogin.orario(1, 0)).ToString("HH:mm") : x = 2
                    Case CDate(FrmLogin.orario(1, 1)).ToString("HH:mm") To CDate(FrmLogin.orario(2, 0)).ToString("HH:mm") : x = 3
                    Case CDate(FrmLogin.orario(2, 1)).ToString("HH:mm") To CDate(FrmLogin.orario(3, 0)).ToString("HH:mm") : x = 4
                    Case CDate(FrmLogin.orario(3, 1)).ToString("HH:mm") To CDate(FrmLogin.orario(4, 0)).ToString("HH:mm") : x = 5
                    Case CDate(FrmLogin.orario(4, 1)).ToString("HH:mm") To CDate(FrmLogin.orario(5, 0)).ToString("HH:mm") : x = 6
                    Case CDate(FrmLogin.orario(5, 1)).ToString("HH:mm") To CDate(FrmLogin.orario(6, 0)).ToString("HH:mm") : x = 7
                    Case Else : x = Nothing
                End Select
            End If
            Return x
        Else
            ' The same two passes for an eight-row table, adding row 7 as period 8 and the gap
            ' before it.
            Dim x As Integer
            Select Case tn.ToString("HH:mm")
                Case CDate(FrmLogin.orario(0, 0)).ToString("HH:mm") To CDate(FrmLogin.orario(0, 1)).ToString("HH:mm") : x = 1
                Case CDate(FrmLogin.orario(1, 0)).ToString("HH:mm") To CDate(FrmLogin.orario(1, 1)).ToString("HH:mm") : x = 2
                Case CDate(FrmLogin.orario(2, 0)).ToString("HH:mm") To CDate(FrmLogin.orario(2, 1)).ToString("HH:mm") : x = 3
                Case CDate(FrmLogin.orario(3, 0)).ToString("HH:mm") To CDate(FrmLogin.orario(3, 1)).ToString("HH:mm") : x = 4
                Case CDate(FrmLogin.orario(4, 0)).ToString("HH:mm") To CDate(FrmLogin.orario(4, 1)).ToString("HH:mm") : x = 5
                Case CDate(FrmLogin.orario(5, 0)).ToString("HH:mm") To CDate(FrmLogin.orario(5, 1)).ToString("HH:mm") : x = 6
                Case CDate(FrmLogin.orario(6, 0)).ToString("HH:mm") To CDate(FrmLogin.orario(6, 1)).ToString("HH:mm") : x = 7
                Case CDate(FrmLogin.orario(7, 0)).ToString("HH:mm") To CDate(FrmLogin.orario(7, 1)).ToString("HH:mm") : x = 8
                Case Else : x = Nothing
            End Select

            If x = Nothing Then
                Select Case tn.ToString("HH:mm")
                    Case CDate(FrmLogin.orario(0, 1)).ToString("HH:mm") To CDate(FrmLogin.orario(1, 0)).ToString("HH:mm") : x = 2
                    Case CDate(FrmLogin.orario(1, 1)).ToString("HH:mm") To CDate(FrmLogin.orario(2, 0)).ToString("HH:mm") : x = 3
                    Case CDate(FrmLogin.orario(2, 1)).ToString("HH:mm") To CDate(FrmLogin.orario(3, 0)).ToString("HH:mm") : x = 4
                    Case CDate(FrmLogin.orario(3, 1)).ToString("HH:mm") To CDate(FrmLogin.orario(4, 0)).ToString("HH:mm") : x = 5
                    Case CDate(FrmLogin.orario(4, 1)).ToString("HH:mm") To CDate(FrmLogin.orario(5, 0)).ToString("HH:mm") : x = 6
                    Case CDate(FrmLogin.orario(5, 1)).ToString("HH:mm") To CDate(FrmLogin.orario(6, 0)).ToString("HH:mm") : x = 7
                    Case CDate(FrmLogin.orario(6, 1)).ToString("HH:mm") To CDate(FrmLogin.orario(7, 0)).ToString("HH:mm") : x = 8
                    Case Else : x = Nothing
                End Select
            End If
            Return x
        End If
    End Function

End Module
