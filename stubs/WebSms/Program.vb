' Stands in for the WebSMS SOAP gateway (https://www.websms.com.cy/webservices/soap.php) that
' Melvirel reaches through cy.com.websms.www.WebsmsService (src/cy/com/websms/www/Reference.vb).
' An HTTP service on 127.0.0.1 that answers the four SOAP 1.1 document/literal operations the
' program calls (Authenticate, getCredits, sendSM, getBatchStatus) for the one account given on
' the command line; Gateway.vb does the work.
'
'   dotnet WebSms.dll --port 18080 --user school --password secret --credits 100 --log sms.log
'
' The program's setting Melvirel_cy_com_websms_www_WebsmsService then points at
' http://127.0.0.1:18080/webservices/soap.php (any path is answered).
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml.Linq

Module Program
    Private ReadOnly SoapNs As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"

    Function Main(args As String()) As Integer
        Dim port = 18080
        Dim user = "websms", password = "websms", logPath = "websms.log"
        Dim credits As Decimal = 100D
        For i = 0 To args.Length - 2
            Select Case args(i)
                Case "--port" : port = Integer.Parse(args(i + 1))
                Case "--user" : user = args(i + 1)
                Case "--password" : password = args(i + 1)
                Case "--credits" : credits = Decimal.Parse(args(i + 1), Globalization.CultureInfo.InvariantCulture)
                Case "--log" : logPath = args(i + 1)
            End Select
        Next
        Dim dir = Path.GetDirectoryName(Path.GetFullPath(logPath))
        Directory.CreateDirectory(dir)
        Dim gateway As New Gateway(user, password, credits, logPath)

        Dim listener As New HttpListener()
        listener.Prefixes.Add($"http://127.0.0.1:{port}/")
        listener.Start()
        Console.WriteLine($"WebSMS stand-in on http://127.0.0.1:{port}/ for account '{user}' with {credits} credits; log {Path.GetFullPath(logPath)}")
        While True
            Dim context = listener.GetContext()
            Try
                Serve(context, gateway)
            Catch ex As Exception
                Console.WriteLine("error: " & ex.ToString())
                Try
                    context.Response.Abort()
                Catch
                End Try
            End Try
        End While
        Return 0
    End Function

    ''' <summary>Reads one SOAP request, lets the gateway answer it and writes the envelope back.</summary>
    Private Sub Serve(context As HttpListenerContext, gateway As Gateway)
        Dim request = context.Request
        Dim status = 200
        Dim body As XElement
        If request.HttpMethod <> "POST" Then
            status = 405
            body = Fault("soap:Client", "Only SOAP 1.1 POST requests are answered.")
        Else
            Dim text As String
            Using reader As New StreamReader(request.InputStream, If(request.ContentEncoding, Encoding.UTF8))
                text = reader.ReadToEnd()
            End Using
            Try
                Dim envelope = XDocument.Parse(text)
                Dim operation = envelope.Root.Element(SoapNs + "Body").Elements().First()
                Console.WriteLine($"{DateTime.Now:HH:mm:ss} {request.Headers("SOAPAction")} {operation.Name.LocalName}")
                body = gateway.Answer(operation)
            Catch ex As SoapFault
                status = 500
                body = Fault("soap:Client", ex.Message)
            Catch ex As Exception
                status = 500
                body = Fault("soap:Client", "Malformed SOAP request: " & ex.Message)
            End Try
        End If
        Dim reply As New XDocument(New XDeclaration("1.0", "utf-8", Nothing),
            New XElement(SoapNs + "Envelope",
                New XAttribute(XNamespace.Xmlns + "soap", SoapNs.NamespaceName),
                New XAttribute(XNamespace.Xmlns + "xsi", "http://www.w3.org/2001/XMLSchema-instance"),
                New XElement(SoapNs + "Body", body)))
        Dim bytes As Byte()
        Using ms As New MemoryStream()
            Using w As New StreamWriter(ms, New UTF8Encoding(False))
                reply.Save(w, SaveOptions.DisableFormatting)
            End Using
            bytes = ms.ToArray()
        End Using
        context.Response.StatusCode = status
        context.Response.ContentType = "text/xml; charset=utf-8"
        context.Response.ContentLength64 = bytes.Length
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub

    Private Function Fault(code As String, text As String) As XElement
        Return New XElement(SoapNs + "Fault",
                            New XElement("faultcode", code),
                            New XElement("faultstring", text))
    End Function
End Module

''' <summary>A request the gateway refuses as a whole; it goes back as a SOAP fault.</summary>
Public Class SoapFault
    Inherits Exception
    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
End Class
