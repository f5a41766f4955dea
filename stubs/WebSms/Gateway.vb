' Stands in for the WebSMS gateway's account and message handling behind its SOAP operations:
' one account (user name, password, credits from the command line), sessions, batches and the
' log file of every message sent. Request and reply shapes are those of the program's proxy,
' src/cy/com/websms/www/Reference.vb (namespace http://www.websms.com.cy/webservices/websms.xsd,
' wrapper elements qualified, their children unqualified).
'
' Charging rule: each accepted recipient costs one credit per segment. A text is counted in GSM
' 03.38 septets: a character of the GSM extension table (^ { } \ [ ~ ] | €) counts two, any
' other character one (a line break CR LF counts once); up to 160 septets is one segment, a
' longer text is sent in parts of 153. This is the count frmSMS shows for WebSMS.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml.Linq

''' <summary>
''' Nothing reaches a phone here, unlike the WebSMS service: each accepted recipient only becomes
''' one tab-separated line in the log file (time, batch id, sender, number, segments, escaped text).
''' The tests read a message's number from the fourth field and its text from the sixth.
''' </summary>
Public Class Gateway
    Private Shared ReadOnly X As XNamespace = "http://www.websms.com.cy/webservices/websms.xsd"
    Private Shared ReadOnly Xsi As XNamespace = "http://www.w3.org/2001/XMLSchema-instance"
    Private Const ExtensionChars As String = "^{}\[~]|€"
    Private Shared ReadOnly SessionLife As TimeSpan = TimeSpan.FromHours(1)

    Private ReadOnly User As String
    Private ReadOnly Password As String
    Private ReadOnly LogPath As String
    Private Credits As Decimal
    Private ReadOnly Sessions As New Dictionary(Of String, DateTime)
    Private ReadOnly Batches As New Dictionary(Of String, Batch)
    ' Batch ids go on from the start time, so a restarted stand-in does not repeat earlier ids.
    Private NextBatch As Integer = CInt((DateTime.UtcNow - New DateTime(2024, 1, 1)).TotalSeconds)
    Private NextMessage As Integer = 1

    Private Class Batch
        Public Created As DateTime
        Public Sender As String
        Public Text As String
        Public Segments As Integer
        Public Recipients As New List(Of (Id As String, [To] As String))
    End Class

    Public Sub New(user As String, password As String, credits As Decimal, logPath As String)
        Me.User = user
        Me.Password = password
        Me.Credits = credits
        Me.LogPath = logPath
    End Sub

    ''' <summary>Answers one operation element of a SOAP body with the reply element.</summary>
    Public Function Answer(operation As XElement) As XElement
        SyncLock Me
            If operation.Name.Namespace <> X Then Throw New SoapFault("Unknown namespace " & operation.Name.NamespaceName)
            Select Case operation.Name.LocalName
                Case "AuthRequest" : Return Authenticate(Child(operation, "username"), Child(operation, "password"))
                Case "session_id2" : Return GetCredits(operation.Value)
                Case "isSessionValid", "session_id" : Return New XElement(X + "session_valid", If(SessionValid(operation.Value), "true", "false"))
                Case "sendSMRequest" : Return SendSM(operation)
                Case "batchRequest" : Return GetBatchStatus(Child(operation, "sessionId"), Child(operation, "batchId"))
                Case Else : Throw New SoapFault("Unknown operation " & operation.Name.LocalName)
            End Select
        End SyncLock
    End Function

    Private Shared Function Child(parent As XElement, name As String) As String
        Dim e = parent.Element(name)
        Return If(e Is Nothing, Nothing, e.Value)
    End Function

    Private Function Authenticate(userName As String, pass As String) As XElement
        If userName = User AndAlso pass = Password Then
            Dim session = Guid.NewGuid().ToString("N")
            Sessions(session) = DateTime.Now
            Return New XElement(X + "AuthResponse",
                                New XElement("success", 1),
                                New XElement("session_id", session),
                                New XElement("message", ""))
        End If
        Return New XElement(X + "AuthResponse",
                            New XElement("success", 0),
                            New XElement("session_id", ""),
                            New XElement("message", "Authentication failed: wrong username or password"))
    End Function

    Private Function SessionValid(session As String) As Boolean
        Dim started As DateTime
        If session Is Nothing OrElse Not Sessions.TryGetValue(session, started) Then Return False
        If DateTime.Now - started > SessionLife Then
            Sessions.Remove(session)
            Return False
        End If
        Return True
    End Function

    Private Function GetCredits(session As String) As XElement
        If Not SessionValid(session) Then Throw New SoapFault("Invalid or expired session")
        Return New XElement(X + "credits", Amount(Credits))
    End Function

    Private Function SendSM(request As XElement) As XElement
        Dim session = Child(request, "session_id")
        Dim sender = Child(request, "from")
        Dim text = Child(request, "message")
        Dim coding = Child(request, "data_coding")
        Dim recipients = request.Elements("to").Select(Function(e) e.Value.Trim()).ToList()

        Dim problem As String = Nothing
        If Not SessionValid(session) Then
            problem = "Invalid or expired session"
        ElseIf coding IsNot Nothing AndAlso coding <> "GSM" Then
            problem = "Unknown data_coding " & coding
        ElseIf String.IsNullOrWhiteSpace(sender) OrElse sender.Length > If(IsNumber(sender), 16, 11) Then
            problem = "Invalid sender"
        ElseIf String.IsNullOrEmpty(text) Then
            problem = "Empty message"
        End If

        Dim segments = If(text Is Nothing, 0, CountSegments(text))
        Dim tor As New List(Of XElement)
        Dim accepted As New List(Of String)
        For Each number In recipients
            Dim ok = Regex.IsMatch(number, "^(\+357|00357|357)?9\d{7}$")
            If ok Then accepted.Add(number)
            tor.Add(New XElement("tor", New XElement("to", number), New XElement("status", If(ok, 0, 1))))
        Next
        If problem Is Nothing Then
            If accepted.Count = 0 Then
                problem = "No valid recipients"
            ElseIf segments * accepted.Count > Credits Then
                problem = $"Insufficient credits: {segments * accepted.Count} needed, {Amount(Credits)} left"
            End If
        End If
        If problem IsNot Nothing Then
            Return New XElement(X + "sendSMResponse",
                                New XElement("status", "ERROR"),
                                New XElement("error", problem),
                                New XElement("credits", Amount(Credits)),
                                tor)
        End If

        Credits -= segments * accepted.Count
        Dim batchId = NextBatch.ToString(CultureInfo.InvariantCulture)
        NextBatch += 1
        Dim b As New Batch With {.Created = DateTime.Now, .Sender = sender, .Text = text, .Segments = segments}
        Using log As New StreamWriter(New FileStream(LogPath, FileMode.Append, FileAccess.Write, FileShare.ReadWrite), New UTF8Encoding(False))
            For Each number In accepted
                Dim id = NextMessage.ToString(CultureInfo.InvariantCulture)
                NextMessage += 1
                b.Recipients.Add((id, number))
                log.WriteLine(String.Join(vbTab, b.Created.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture),
                                          batchId, Escape(sender), number, segments.ToString(CultureInfo.InvariantCulture), Escape(text)))
            Next
        End Using
        Batches(batchId) = b
        Console.WriteLine($"batch {batchId}: {accepted.Count} recipient(s) x {segments} segment(s), {Amount(Credits)} credits left")
        Return New XElement(X + "sendSMResponse",
                            New XElement("batchId", batchId),
                            New XElement("status", "OK"),
                            New XElement("credits", Amount(Credits)),
                            tor)
    End Function

    ''' <summary>
    ''' Every known batch is answered at once as COMPLETED, with each message DELIVERED at the
    ''' batch's creation time and as segment 1. This differs from a real gateway, whose status
    ''' follows what actually happened to the messages.
    ''' </summary>
    Private Function GetBatchStatus(session As String, batchId As String) As XElement
        Dim b As Batch = Nothing
        If Not SessionValid(session) Then
            Return New XElement(X + "batchResponse", New XElement("error", "Invalid or expired session"))
        ElseIf batchId Is Nothing OrElse Not Batches.TryGetValue(batchId, b) Then
            Return New XElement(X + "batchResponse", New XElement("error", "Unknown batch " & batchId))
        End If
        ' Success is the absence of <error>: the program takes an empty <error/> as a failure.
        Dim stamp = b.Created.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture)
        Return New XElement(X + "batchResponse",
                            New XElement("batchId", batchId),
                            New XElement("createdOn", stamp),
                            New XElement("sendOn", stamp),
                            New XElement("completedOn", stamp),
                            New XElement("messageCount", b.Recipients.Count),
                            New XElement("status", "COMPLETED"),
                            New XElement("message", $"{b.Recipients.Count} message(s) delivered"),
                            b.Recipients.Select(Function(r) New XElement("messageStatus",
                                New XElement("messageId", r.Id),
                                New XElement("to", r.To),
                                New XElement("from", b.Sender),
                                New XElement("delivered_on", stamp),
                                New XElement("message", b.Text),
                                New XElement("encoding", "GSM"),
                                New XElement("totalSegments", b.Segments),
                                New XElement("segmentNumber", 1),
                                New XElement("status", "DELIVERED"))))
    End Function

    ''' <summary>Segments a text takes, by the charging rule at the top of this file.</summary>
    Public Shared Function CountSegments(text As String) As Integer
        Dim septets = 0
        For Each c In text.Replace(vbCrLf, vbLf)
            septets += If(ExtensionChars.Contains(c), 2, 1)
        Next
        If septets <= 160 Then Return 1
        Return (septets + 152) \ 153
    End Function

    Private Shared Function IsNumber(s As String) As Boolean
        Return Regex.IsMatch(s, "^\+?\d+$")
    End Function

    Private Shared Function Amount(d As Decimal) As String
        Return d.ToString(CultureInfo.InvariantCulture)
    End Function

    ''' <summary>One log line per message: backslash, tab and line breaks are written escaped.</summary>
    Private Shared Function Escape(s As String) As String
        Return s.Replace("\", "\\").Replace(vbTab, "\t").Replace(vbCr, "\r").Replace(vbLf, "\n")
    End Function
End Class
