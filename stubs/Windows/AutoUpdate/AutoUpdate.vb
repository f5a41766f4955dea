' Stand-in for autoupdate.exe, the updater that AutoUpdate.cab downloads next to Melvirel.exe and
' starts when Update.dat names a newer version, with one argument
' "Melvirel.exe path|folder of the new version|its file|restart marker|Melvirel's command line".
' The real updater is not part of the program. This one replaces nothing: it records the request,
' one line per start, in "<its own file>.log" beside itself, and ends.
Module AutoUpdateStandIn
    Sub Main()
        Dim self As String = Reflection.Assembly.GetEntryAssembly().Location
        Dim request As String = String.Join(" ", Environment.GetCommandLineArgs().Skip(1))
        IO.File.AppendAllText(self & ".log", request & vbLf)
    End Sub
End Module
