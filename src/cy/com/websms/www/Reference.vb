' Wraps an SMS SOAP web service so the program can log in, check a session, read the credit
' balance, send one message to a list of recipients and query a batch's delivery status. Each
' operation has a blocking function and a pair of Async overloads. The blocking function reads
' element 0 of the array returned by the base Invoke call as its result and copies the later
' elements into its ByRef parameters. The Async path lazily creates one completion delegate per
' operation and raises a typed event whose args class keeps that same results array. The shadowed
' Url and UseDefaultCredentials properties share one flag, so that switching away from a local
' test endpoint turns off default credentials unless the caller set them. The data classes and
' enums describe the XML shapes that the responses are read into.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace cy.com.websms.www
    
    ''' <summary>
    ''' Every public call goes through SoapHttpClientProtocol.Invoke or InvokeAsync with the
    ''' operation name. The SoapDocumentMethod attribute on each function fixes the SOAPAction and
    ''' whether its parameters are wrapped in a named request element or sent bare.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4161.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="WebsmsSoapBinding", [Namespace]:="http://www.websms.com.cy/webservices/websms.wsdl")>  _
    Public Class WebsmsService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Stays Nothing until the first AuthenticateAsync call creates it, and is then reused for
        ''' every later call, so all pending Authenticate calls share one delegate.
        ''' </summary>
        Private AuthenticateOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Same lazy, reused completion delegate as the Authenticate field, here for
        ''' isSessionValid.
        ''' </summary>
        Private isSessionValidOperationCompleted As System.Threading.SendOrPostCallback
        
        Private getCreditsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private sendSMOperationCompleted As System.Threading.SendOrPostCallback
        
        Private getBatchStatusOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Is False only while the constructor's automatic choice of default credentials for a
        ''' local endpoint is in effect. Once the caller sets UseDefaultCredentials, or the starting
        ''' URL is not local, it is True and the Url setter no longer touches credentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            ' The base constructor runs first, so the property sets below land on a ready protocol
            ' object.
            MyBase.New
            ' This goes through the shadowed Url setter. MyBase.Url is still empty here, so the
            ' setter's first test is False and it leaves credentials alone on this first
            ' assignment.
            Me.Url = My.MySettings.Default.Melvirel_cy_com_websms_www_WebsmsService
            ' Local means the host is localhost and the port is 1024 or higher, as
            ' IsLocalFileSystemWebService tests.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment goes through the shadowed property, whose setter marks the
                ' choice as explicit.
                Me.UseDefaultCredentials = true
                ' This must come after the line above, because that setter has just set the flag
                ' to True. Resetting it to False marks the choice as automatic, so that a later
                ' move to a remote Url can undo it.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a remote starting URL the inherited credential default is kept and treated
                ' as deliberate, so later Url changes never alter it.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows hides the base Url only for code that uses a WebsmsService reference. Setting
        ''' Url through a SoapHttpClientProtocol reference skips the credential check below.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Example: built with a localhost URL on port 8080, the proxy has
                ' UseDefaultCredentials True and the flag False. Setting Url to a remote host
                ' makes all three tests true, so default credentials are switched off. If the
                ' caller had set UseDefaultCredentials in between, the flag is True and the
                ' setting stays.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                ' The base URL is replaced only after the test, because the test reads the old
                ' value from MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' This writes the base value first, then pins it.
                MyBase.UseDefaultCredentials = value
                ' Any explicit set, even one that repeats the current value, stops the Url setter
                ' from changing credentials from then on.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event AuthenticateCompleted As AuthenticateCompletedEventHandler
        
        '''<remarks/>
        Public Event isSessionValidCompleted As isSessionValidCompletedEventHandler
        
        '''<remarks/>
        Public Event getCreditsCompleted As getCreditsCompletedEventHandler
        
        '''<remarks/>
        Public Event sendSMCompleted As sendSMCompletedEventHandler
        
        '''<remarks/>
        Public Event getBatchStatusCompleted As getBatchStatusCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.websms.com/Authenticate", RequestElementName:="AuthRequest", RequestNamespace:="http://www.websms.com.cy/webservices/websms.xsd", ResponseElementName:="AuthResponse", ResponseNamespace:="http://www.websms.com.cy/webservices/websms.xsd", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Authenticate(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal username As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal password As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef session_id As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef message As String) As <System.Xml.Serialization.XmlElementAttribute("success", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Integer
            ' Only username and password are sent, inside the wrapping request element. The
            ' returned array holds the return value at index 0, followed by the ByRef outputs in
            ' declaration order: success, then session_id, then message.
            Dim results() As Object = Me.Invoke("Authenticate", New Object() {username, password})
            session_id = CType(results(1),String)
            message = CType(results(2),String)
            ' CType unboxes the Object element. If the element is not an Integer, this throws
            ' InvalidCastException.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AuthenticateAsync(ByVal username As String, ByVal password As String)
            ' Passing Nothing as userState means handlers cannot tell concurrent calls started
            ' this way apart by UserState.
            Me.AuthenticateAsync(username, password, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AuthenticateAsync(ByVal username As String, ByVal password As String, ByVal userState As Object)
            ' The delegate is built once and cached, so repeated async calls do not allocate a new
            ' delegate each time.
            If (Me.AuthenticateOperationCompleted Is Nothing) Then
                Me.AuthenticateOperationCompleted = AddressOf Me.OnAuthenticateOperationCompleted
            End If
            ' InvokeAsync returns at once. When the call ends, the cached callback gets an
            ' InvokeCompletedEventArgs whose Results follow the same layout as the blocking call's
            ' array.
            Me.InvokeAsync("Authenticate", New Object() {username, password}, Me.AuthenticateOperationCompleted, userState)
        End Sub
        
        Private Sub OnAuthenticateOperationCompleted(ByVal arg As Object)
            ' AuthenticateCompletedEvent is the backing delegate that Visual Basic creates for the
            ' event. It is Nothing when no handler is attached, and then the completed result is
            ' simply dropped.
            If (Not (Me.AuthenticateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed on unchanged. A failed call
                ' reaches handlers through Error, and reading a result property then throws.
                RaiseEvent AuthenticateCompleted(Me, New AuthenticateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.websms.com/isSessionValid", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function isSessionValid(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.websms.com.cy/webservices/websms.xsd")> ByVal session_id As String) As <System.Xml.Serialization.XmlElementAttribute("session_valid", [Namespace]:="http://www.websms.com.cy/webservices/websms.xsd")> Boolean
            ' With the bare parameter style, session_id goes out as its own element with no
            ' wrapper, and the single Boolean comes back at index 0.
            Dim results() As Object = Me.Invoke("isSessionValid", New Object() {session_id})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub isSessionValidAsync(ByVal session_id As String)
            Me.isSessionValidAsync(session_id, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub isSessionValidAsync(ByVal session_id As String, ByVal userState As Object)
            If (Me.isSessionValidOperationCompleted Is Nothing) Then
                Me.isSessionValidOperationCompleted = AddressOf Me.OnisSessionValidOperationCompleted
            End If
            Me.InvokeAsync("isSessionValid", New Object() {session_id}, Me.isSessionValidOperationCompleted, userState)
        End Sub
        
        Private Sub OnisSessionValidOperationCompleted(ByVal arg As Object)
            If (Not (Me.isSessionValidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent isSessionValidCompleted(Me, New isSessionValidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.websms.com/getCredits", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function getCredits(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.websms.com.cy/webservices/websms.xsd")> ByVal session_id2 As String) As <System.Xml.Serialization.XmlElementAttribute("credits", [Namespace]:="http://www.websms.com.cy/webservices/websms.xsd")> Single
            ' This uses the bare style like isSessionValid. The balance comes back as a Single at
            ' index 0, so it can carry a fractional amount.
            Dim results() As Object = Me.Invoke("getCredits", New Object() {session_id2})
            Return CType(results(0),Single)
        End Function
        
        '''<remarks/>
        Public Overloads Sub getCreditsAsync(ByVal session_id2 As String)
            Me.getCreditsAsync(session_id2, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getCreditsAsync(ByVal session_id2 As String, ByVal userState As Object)
            ' Same lazy delegate caching as for AuthenticateAsync.
            If (Me.getCreditsOperationCompleted Is Nothing) Then
                Me.getCreditsOperationCompleted = AddressOf Me.OngetCreditsOperationCompleted
            End If
            Me.InvokeAsync("getCredits", New Object() {session_id2}, Me.getCreditsOperationCompleted, userState)
        End Sub
        
        Private Sub OngetCreditsOperationCompleted(ByVal arg As Object)
            If (Not (Me.getCreditsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getCreditsCompleted(Me, New getCreditsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.websms.com/sendSM", RequestElementName:="sendSMRequest", RequestNamespace:="http://www.websms.com.cy/webservices/websms.xsd", ResponseNamespace:="http://www.websms.com.cy/webservices/websms.xsd", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function sendSM(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal session_id As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal from As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal message As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal data_coding As dataCoding, <System.Xml.Serialization.XmlElementAttribute("to", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal [to]() As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef status As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef [error] As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef credits As Single, <System.Xml.Serialization.XmlElementAttribute("tor", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef tor() As messageStatus) As <System.Xml.Serialization.XmlElementAttribute("batchId", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
            ' The [to] array is written as one repeated "to" element per recipient with no wrapper
            ' element, so an empty array sends no recipients. data_coding is written as its enum
            ' member name.
            Dim results() As Object = Me.Invoke("sendSM", New Object() {session_id, from, message, data_coding, [to]})
            ' The result layout is batchId at 0, then status, error, credits and tor at 1 to 4.
            ' Each is taken from its fixed index.
            status = CType(results(1),String)
            [error] = CType(results(2),String)
            credits = CType(results(3),Single)
            ' Each messageStatus entry pairs a recipient string with an integer status code.
            tor = CType(results(4),messageStatus())
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub sendSMAsync(ByVal session_id As String, ByVal from As String, ByVal message As String, ByVal data_coding As dataCoding, ByVal [to]() As String)
            Me.sendSMAsync(session_id, from, message, data_coding, [to], Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub sendSMAsync(ByVal session_id As String, ByVal from As String, ByVal message As String, ByVal data_coding As dataCoding, ByVal [to]() As String, ByVal userState As Object)
            If (Me.sendSMOperationCompleted Is Nothing) Then
                Me.sendSMOperationCompleted = AddressOf Me.OnsendSMOperationCompleted
            End If
            ' This sends the same five-element input array as the blocking sendSM, so both paths
            ' put the same request on the wire.
            Me.InvokeAsync("sendSM", New Object() {session_id, from, message, data_coding, [to]}, Me.sendSMOperationCompleted, userState)
        End Sub
        
        Private Sub OnsendSMOperationCompleted(ByVal arg As Object)
            If (Not (Me.sendSMCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args object keeps the raw results array, which has the same five-slot layout
                ' as sendSM.
                RaiseEvent sendSMCompleted(Me, New sendSMCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.websms.com/getBatchStatus", RequestElementName:="batchRequest", RequestNamespace:="http://www.websms.com.cy/webservices/websms.xsd", ResponseElementName:="batchResponse", ResponseNamespace:="http://www.websms.com.cy/webservices/websms.xsd", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getBatchStatus(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal sessionId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef batchId As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef createdOn As Date, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlIgnoreAttribute()> ByRef createdOnSpecified As Boolean, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef sendOn As Date, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlIgnoreAttribute()> ByRef sendOnSpecified As Boolean, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef completedOn As Date, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlIgnoreAttribute()> ByRef completedOnSpecified As Boolean, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef messageCount As Integer, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlIgnoreAttribute()> ByRef messageCountSpecified As Boolean, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef status As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef message As String, <System.Xml.Serialization.XmlElementAttribute("messageStatus", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef messageStatus() As messageDeliveryStatus) As <System.Xml.Serialization.XmlElementAttribute("error", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
            ' batchId is the only ByRef parameter that is also sent; the service's value then
            ' overwrites it. The returned array has 13 entries: the error string at 0, then
            ' batchId, createdOn, createdOnSpecified and so on, up to messageStatus at 12.
            Dim results() As Object = Me.Invoke("getBatchStatus", New Object() {sessionId, batchId})
            batchId = CType(results(1),String)
            createdOn = CType(results(2),Date)
            ' Each Date and the messageCount come with a Specified flag. Following the
            ' XmlSerializer convention, read the value only when its flag is True, because
            ' otherwise it is just the type's default, such as Date.MinValue or 0.
            createdOnSpecified = CType(results(3),Boolean)
            sendOn = CType(results(4),Date)
            sendOnSpecified = CType(results(5),Boolean)
            completedOn = CType(results(6),Date)
            completedOnSpecified = CType(results(7),Boolean)
            messageCount = CType(results(8),Integer)
            messageCountSpecified = CType(results(9),Boolean)
            status = CType(results(10),String)
            message = CType(results(11),String)
            messageStatus = CType(results(12),messageDeliveryStatus())
            ' The return value is the element named "error", not a status. Callers should look at
            ' this string, as well as at status and message.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub getBatchStatusAsync(ByVal sessionId As String, ByVal batchId As String)
            Me.getBatchStatusAsync(sessionId, batchId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getBatchStatusAsync(ByVal sessionId As String, ByVal batchId As String, ByVal userState As Object)
            If (Me.getBatchStatusOperationCompleted Is Nothing) Then
                Me.getBatchStatusOperationCompleted = AddressOf Me.OngetBatchStatusOperationCompleted
            End If
            ' Only sessionId and batchId are sent. All other getBatchStatus fields are outputs and
            ' arrive in the completed event's results.
            Me.InvokeAsync("getBatchStatus", New Object() {sessionId, batchId}, Me.getBatchStatusOperationCompleted, userState)
        End Sub
        
        Private Sub OngetBatchStatusOperationCompleted(ByVal arg As Object)
            If (Not (Me.getBatchStatusCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getBatchStatusCompleted(Me, New getBatchStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' The base class cancels the pending async call that was started with this same
            ' userState object, and that call then reports Cancelled as True in its completed
            ' event.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Example: a URL with host LOCALHOST on port 8080 returns True, because the host compare
        ''' ignores case and 8080 is at least 1024. The same host on the default port 80 returns
        ''' False, as does any other host name.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Returning early for Nothing or an empty value lets the Url setter call this on a
            ' base URL that has not been set yet without parsing it.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed URL makes the Uri constructor throw UriFormatException,
            ' which leaves the constructor or the Url setter without changing anything.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4161.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.websms.com.cy/webservices/websms.xsd")>  _
    Public Class messageStatus
        
        ''' <summary>
        ''' This is the recipient string that sendSM returns in each tor entry. Unqualified form
        ''' means the element is written without a namespace.
        ''' </summary>
        Private toField As String
        
        ''' <summary>
        ''' This is a plain integer, so no enum here limits which status codes the service may
        ''' return.
        ''' </summary>
        Private statusField As Integer
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property [to]() As String
            Get
                Return Me.toField
            End Get
            Set
                Me.toField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property status() As Integer
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4161.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.websms.com.cy/webservices/websms.xsd")>  _
    Public Class messageDeliveryStatus
        
        ''' <summary>
        ''' One entry of getBatchStatus's messageStatus array; every element is unqualified like the
        ''' rest of the response.
        ''' </summary>
        Private messageIdField As String
        
        Private toField As String
        
        Private fromField As String
        
        ''' <summary>
        ''' When delivered_onFieldSpecified is False, this holds Date's default value and not a
        ''' delivery time.
        ''' </summary>
        Private delivered_onField As Date
        
        ''' <summary>
        ''' XmlSerializer sets this True on read only when a delivered_on element is present, and
        ''' writes delivered_on only when it is True. The XmlIgnore attribute on the property keeps
        ''' the flag itself out of the XML.
        ''' </summary>
        Private delivered_onFieldSpecified As Boolean
        
        Private messageField As String
        
        ''' <summary>
        ''' dataCoding has GSM as its only member, so any other text in this element makes
        ''' XmlSerializer fail to read the response.
        ''' </summary>
        Private encodingField As dataCoding
        
        ''' <summary>
        ''' totalSegments and segmentNumber arrive as plain integers with no Specified flag, so a
        ''' missing element reads as 0.
        ''' </summary>
        Private totalSegmentsField As Integer
        
        Private segmentNumberField As Integer
        
        ''' <summary>
        ''' This can only be PENDING, DELIVERED or FAILED. Any other text in the element makes
        ''' deserialization fail.
        ''' </summary>
        Private statusField As messageStatusCoding
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property messageId() As String
            Get
                Return Me.messageIdField
            End Get
            Set
                Me.messageIdField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property [to]() As String
            Get
                Return Me.toField
            End Get
            Set
                Me.toField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property from() As String
            Get
                Return Me.fromField
            End Get
            Set
                Me.fromField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property delivered_on() As Date
            Get
                Return Me.delivered_onField
            End Get
            Set
                Me.delivered_onField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property delivered_onSpecified() As Boolean
            Get
                Return Me.delivered_onFieldSpecified
            End Get
            Set
                Me.delivered_onFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property message() As String
            Get
                Return Me.messageField
            End Get
            Set
                Me.messageField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property encoding() As dataCoding
            Get
                Return Me.encodingField
            End Get
            Set
                Me.encodingField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property totalSegments() As Integer
            Get
                Return Me.totalSegmentsField
            End Get
            Set
                Me.totalSegmentsField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property segmentNumber() As Integer
            Get
                Return Me.segmentNumberField
            End Get
            Set
                Me.segmentNumberField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property status() As messageStatusCoding
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4161.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AuthenticateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This has the same layout as Authenticate's Invoke array: success at 0, session_id at 1
        ''' and message at 2.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' AsyncCompletedEventArgs.RaiseExceptionIfNecessary throws
                ' InvalidOperationException for a cancelled call and TargetInvocationException
                ' wrapping Error for a failed one. A result is therefore read only when the call
                ' succeeded.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Integer)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property session_id() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Index 1 holds the session identifier, matching the ByRef order of the blocking
                ' Authenticate.
                Return CType(Me.results(1),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property message() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4161.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class isSessionValidCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' The check runs before the unboxing, so a failed or cancelled call throws here
                ' instead of reading the results array.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4161.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class getCreditsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Single
            Get
                Me.RaiseExceptionIfNecessary
                ' As with the other Result properties, the check runs first, and then the Single
                ' at index 0 is unboxed.
                Return CType(Me.results(0),Single)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.websms.com.cy/webservices/websms.xsd")>  _
    Public Enum dataCoding
        ''' <summary>
        ''' XmlSerializer writes and reads the member name as element text. As the enum's zero
        ''' value, GSM is also what an unset dataCoding holds.
        ''' </summary>
        GSM
    End Enum
    
    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.websms.com.cy/webservices/websms.xsd")>  _
    Public Enum messageStatusCoding
        ''' <summary>
        ''' PENDING is the zero value, so a messageDeliveryStatus whose status element was never set
        ''' reads as PENDING.
        ''' </summary>
        PENDING
        DELIVERED
        FAILED
    End Enum
    
    ''' <summary>
    ''' The event handler shape for AuthenticateCompleted. The sender is the WebsmsService instance
    ''' that raised it.
    ''' </summary>
    Public Delegate Sub AuthenticateCompletedEventHandler(ByVal sender As Object, ByVal e As AuthenticateCompletedEventArgs)
    
    Public Delegate Sub isSessionValidCompletedEventHandler(ByVal sender As Object, ByVal e As isSessionValidCompletedEventArgs)
    
    Public Delegate Sub getCreditsCompletedEventHandler(ByVal sender As Object, ByVal e As getCreditsCompletedEventArgs)
    
    Public Delegate Sub sendSMCompletedEventHandler(ByVal sender As Object, ByVal e As sendSMCompletedEventArgs)
    
    Public Delegate Sub getBatchStatusCompletedEventHandler(ByVal sender As Object, ByVal e As getBatchStatusCompletedEventArgs)
    
    ''' <summary>
    ''' Carries the outcome of sendSMAsync, with error, cancellation and user state held by the
    ''' AsyncCompletedEventArgs base.
    ''' </summary>
    Public Class sendSMCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This has the same layout as sendSM's array: batchId at 0, then status, error, credits
        ''' and the tor array at 4.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
    End Class
    
    Public Class getBatchStatusCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This has the same 13-slot layout as getBatchStatus: the error string at 0 and the
        ''' messageDeliveryStatus array at 12.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
    End Class
    
End Namespace
