' Sends email through a remote SOAP service over WCF, using two operations: one for a customer
' message, and one that also carries an XML attachment and its file name. Each operation can be
' called in three ways: as a raw Begin/End pair on a request message, as a private Begin/End pair
' that builds the request from flat arguments and unwraps the Boolean result, or as an event-based
' *Async method. The *Async methods pack their arguments into a positional Object array and hand
' it to ClientBase.InvokeAsync with three delegates. Those delegates unpack the array, call the
' private Begin, unwrap the result in End, and raise a Completed event. The nested channel class
' turns each Begin/End into ChannelBase.BeginInvoke/EndInvoke by operation name, and
' OpenAsync/CloseAsync use the same delegate pattern for the connection's lifetime.
Imports System.Net
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.Xml.Serialization


Namespace ejShop_ws
    
    ''' <summary>
    ''' Contract for the remote service; ConfigurationName is the value an endpoint's contract
    ''' attribute in the configuration file must match for the constructors that take an endpoint
    ''' configuration name to find it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="ejShop_ws.melbedorOfflineHostIntegrationSoap")>  _
    Public Interface melbedorOfflineHostIntegrationSoap
        
        ''' <summary>
        ''' AsyncPattern splits one service operation into this Begin method and the End method
        ''' below; Action is sent as the SOAP action header, and ReplyAction "*" accepts a reply
        ''' carrying any action value.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/SendCustomerEmail", ReplyAction:="*")>  _
        Function BeginSendCustomerEmail(ByVal request As SendCustomerEmailRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' End methods carry no attribute; WCF pairs each one with its Begin method by name, so
        ''' renaming either half breaks the operation.
        ''' </summary>
        Function EndSendCustomerEmail(ByVal result As System.IAsyncResult) As SendCustomerEmailResponse
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://tempuri.org/SendmelbedorEmail", ReplyAction:="*")>  _
        Function BeginSendmelbedorEmail(ByVal request As SendmelbedorEmailRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndSendmelbedorEmail(ByVal result As System.IAsyncResult) As SendmelbedorEmailResponse
    End Interface
    
    ''' <summary>
    ''' Client proxy: ClientBase owns the channel and its lifetime, and this class adds typed
    ''' operations, event-based async wrappers and Open/Close wrappers on top of it.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")>  _
    Public Class melbedorOfflineHostIntegrationSoapClient
        Inherits System.ServiceModel.ClientBase(Of melbedor.WebShop.Client.ejShop_ws.melbedorOfflineHostIntegrationSoap)
        Implements melbedor.WebShop.Client.ejShop_ws.melbedorOfflineHostIntegrationSoap
        
        ''' <summary>
        ''' These twelve fields cache the begin, end and completed delegates per operation; each
        ''' *Async method creates its three on first call and reuses them afterwards instead of
        ''' allocating new delegates on every call.
        ''' </summary>
        Private onBeginSendCustomerEmailDelegate As BeginOperationDelegate
        
        Private onEndSendCustomerEmailDelegate As EndOperationDelegate
        
        Private onSendCustomerEmailCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginSendmelbedorEmailDelegate As BeginOperationDelegate
        
        Private onEndSendmelbedorEmailDelegate As EndOperationDelegate
        
        Private onSendmelbedorEmailCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginOpenDelegate As BeginOperationDelegate
        
        Private onEndOpenDelegate As EndOperationDelegate
        
        Private onOpenCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginCloseDelegate As BeginOperationDelegate
        
        Private onEndCloseDelegate As EndOperationDelegate
        
        Private onCloseCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Uses the single endpoint for this contract found in the application configuration.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Takes the binding and settings from the named configuration endpoint but sends to the
        ''' given address instead of the configured one.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the endpoint entirely in code, without reading configuration.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Works only when the binding exposes IHttpCookieContainerManager; the getter then returns
        ''' Nothing, while the setter throws instead of silently ignoring the value.
        ''' </summary>
        Public Property CookieContainer() As System.Net.CookieContainer
            Get
                Dim cookieContainerManager As System.ServiceModel.Channels.IHttpCookieContainerManager = Me.InnerChannel.GetProperty(Of System.ServiceModel.Channels.IHttpCookieContainerManager)
                If (Not (cookieContainerManager) Is Nothing) Then
                    Return cookieContainerManager.CookieContainer
                Else
                    Return Nothing
                End If
            End Get
            Set
                Dim cookieContainerManager As System.ServiceModel.Channels.IHttpCookieContainerManager = Me.InnerChannel.GetProperty(Of System.ServiceModel.Channels.IHttpCookieContainerManager)
                If (Not (cookieContainerManager) Is Nothing) Then
                    cookieContainerManager.CookieContainer = value
                Else
                    Throw New System.InvalidOperationException("Unable to set the CookieContainer. Please make sure the binding contains an HttpC"& _ 
                            "ookieContainerBindingElement.")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Raised once for each SendCustomerEmailAsync call; on failure the event arguments carry
        ''' the exception in Error rather than the call throwing.
        ''' </summary>
        Public Event SendCustomerEmailCompleted As System.EventHandler(Of SendCustomerEmailCompletedEventArgs)
        
        ''' <summary>
        ''' Raised once per SendmelbedorEmailAsync call when the call finishes, including on failure.
        ''' </summary>
        Public Event SendmelbedorEmailCompleted As System.EventHandler(Of SendmelbedorEmailCompletedEventArgs)
        
        ''' <summary>
        ''' Reports completion of OpenAsync; there is no result, only Error, Cancelled and
        ''' UserState.
        ''' </summary>
        Public Event OpenCompleted As System.EventHandler(Of System.ComponentModel.AsyncCompletedEventArgs)
        
        Public Event CloseCompleted As System.EventHandler(Of System.ComponentModel.AsyncCompletedEventArgs)
        
        ''' <summary>
        ''' Passes a prepared request message straight to the channel; the caller must pass the
        ''' returned IAsyncResult to the matching End method to obtain the response or the fault.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginSendCustomerEmail(ByVal request As SendCustomerEmailRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements melbedorOfflineHostIntegrationSoap.BeginSendCustomerEmail
            Return MyBase.Channel.BeginSendCustomerEmail(request, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Flat-argument form used by the event-based path: it copies every argument into a new
        ''' request body, one field each.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Private Function BeginSendCustomerEmail(ByVal Key As String, ByVal EmailFrom As String, ByVal EmailTo As String, ByVal Subject As String, ByVal Body As String, ByVal SMTPServer As String, ByVal SMTPAuthenticationRequired As Boolean, ByVal SMTPUser As String, ByVal SMTPPsw As String, ByVal SMTPPort As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As SendCustomerEmailRequest = New SendCustomerEmailRequest()
            inValue.Body = New SendCustomerEmailRequestBody()
            inValue.Body.Key = Key
            inValue.Body.EmailFrom = EmailFrom
            inValue.Body.EmailTo = EmailTo
            inValue.Body.Subject = Subject
            inValue.Body.Body = Body
            inValue.Body.SMTPServer = SMTPServer
            inValue.Body.SMTPAuthenticationRequired = SMTPAuthenticationRequired
            inValue.Body.SMTPUser = SMTPUser
            inValue.Body.SMTPPsw = SMTPPsw
            inValue.Body.SMTPPort = SMTPPort
            ' The cast sends the call through the interface member, so it reaches the public
            ' message-based Begin above rather than this same-named overload.
            Return CType(Me,melbedor.WebShop.Client.ejShop_ws.melbedorOfflineHostIntegrationSoap).BeginSendCustomerEmail(inValue, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The public End carries a long name because the private Boolean End below has the same
        ''' parameter list, and VB cannot overload on return type alone.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ejShop_ws_melbedorOfflineHostIntegrationSoap_EndSendCustomerEmail(ByVal result As System.IAsyncResult) As SendCustomerEmailResponse Implements melbedorOfflineHostIntegrationSoap.EndSendCustomerEmail
            Return MyBase.Channel.EndSendCustomerEmail(result)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Private Function EndSendCustomerEmail(ByVal result As System.IAsyncResult) As Boolean
            ' Throws if the service call failed or the response has no Body; inside InvokeAsync
            ' that exception ends up in the Error of SendCustomerEmailCompleted.
            Dim retVal As SendCustomerEmailResponse = CType(Me,melbedor.WebShop.Client.ejShop_ws.melbedorOfflineHostIntegrationSoap).EndSendCustomerEmail(result)
            Return retVal.Body.SendCustomerEmailResult
        End Function
        
        ''' <summary>
        ''' Unpacks the array built in SendCustomerEmailAsync by position: Key at 0 through SMTPPort
        ''' at 9; each CType unboxes the value that was boxed there, so order and types must match
        ''' that array exactly.
        ''' </summary>
        Private Function OnBeginSendCustomerEmail(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim Key As String = CType(inValues(0),String)
            Dim EmailFrom As String = CType(inValues(1),String)
            Dim EmailTo As String = CType(inValues(2),String)
            Dim Subject As String = CType(inValues(3),String)
            Dim Body As String = CType(inValues(4),String)
            Dim SMTPServer As String = CType(inValues(5),String)
            Dim SMTPAuthenticationRequired As Boolean = CType(inValues(6),Boolean)
            Dim SMTPUser As String = CType(inValues(7),String)
            Dim SMTPPsw As String = CType(inValues(8),String)
            Dim SMTPPort As Integer = CType(inValues(9),Integer)
            Return Me.BeginSendCustomerEmail(Key, EmailFrom, EmailTo, Subject, Body, SMTPServer, SMTPAuthenticationRequired, SMTPUser, SMTPPsw, SMTPPort, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the Boolean in a one-element array; InvokeAsync passes this array on as Results,
        ''' which becomes the first argument of SendCustomerEmailCompletedEventArgs.
        ''' </summary>
        Private Function OnEndSendCustomerEmail(ByVal result As System.IAsyncResult) As Object()
            Dim SendCustomerEmailResult As Boolean = Me.EndSendCustomerEmail(result)
            Return New Object() {SendCustomerEmailResult}
        End Function
        
        ''' <summary>
        ''' Runs on the context InvokeAsync captured when the call started; state is the
        ''' InvokeAsyncCompletedEventArgs it built, and nothing is constructed when no handler is
        ''' attached.
        ''' </summary>
        Private Sub OnSendCustomerEmailCompleted(ByVal state As Object)
            If (Not (Me.SendCustomerEmailCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of melbedorOfflineHostIntegrationSoap).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of melbedorOfflineHostIntegrationSoap).InvokeAsyncCompletedEventArgs)
                RaiseEvent SendCustomerEmailCompleted(Me, New SendCustomerEmailCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same call with no userState, so handlers receive Nothing in UserState.
        ''' </summary>
        Public Overloads Sub SendCustomerEmailAsync(ByVal Key As String, ByVal EmailFrom As String, ByVal EmailTo As String, ByVal Subject As String, ByVal Body As String, ByVal SMTPServer As String, ByVal SMTPAuthenticationRequired As Boolean, ByVal SMTPUser As String, ByVal SMTPPsw As String, ByVal SMTPPort As Integer)
            Me.SendCustomerEmailAsync(Key, EmailFrom, EmailTo, Subject, Body, SMTPServer, SMTPAuthenticationRequired, SMTPUser, SMTPPsw, SMTPPort, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns at once; InvokeAsync calls the begin delegate, calls the end delegate when the
        ''' reply arrives, and then posts the completed delegate so the event fires back on the
        ''' caller's synchronization context.
        ''' </summary>
        Public Overloads Sub SendCustomerEmailAsync(ByVal Key As String, ByVal EmailFrom As String, ByVal EmailTo As String, ByVal Subject As String, ByVal Body As String, ByVal SMTPServer As String, ByVal SMTPAuthenticationRequired As Boolean, ByVal SMTPUser As String, ByVal SMTPPsw As String, ByVal SMTPPort As Integer, ByVal userState As Object)
            If (Me.onBeginSendCustomerEmailDelegate Is Nothing) Then
                Me.onBeginSendCustomerEmailDelegate = AddressOf Me.OnBeginSendCustomerEmail
            End If
            If (Me.onEndSendCustomerEmailDelegate Is Nothing) Then
                Me.onEndSendCustomerEmailDelegate = AddressOf Me.OnEndSendCustomerEmail
            End If
            If (Me.onSendCustomerEmailCompletedDelegate Is Nothing) Then
                Me.onSendCustomerEmailCompletedDelegate = AddressOf Me.OnSendCustomerEmailCompleted
            End If
            ' The array order defines the indices read in OnBeginSendCustomerEmail; for example
            ' SMTPPort 25 is boxed at index 9 and read back by CType(inValues(9), Integer).
            MyBase.InvokeAsync(Me.onBeginSendCustomerEmailDelegate, New Object() {Key, EmailFrom, EmailTo, Subject, Body, SMTPServer, SMTPAuthenticationRequired, SMTPUser, SMTPPsw, SMTPPort}, Me.onEndSendCustomerEmailDelegate, Me.onSendCustomerEmailCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Message-based Begin for the attachment operation; it forwards directly to the channel,
        ''' as BeginSendCustomerEmail does.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginSendmelbedorEmail(ByVal request As SendmelbedorEmailRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements melbedorOfflineHostIntegrationSoap.BeginSendmelbedorEmail
            Return MyBase.Channel.BeginSendmelbedorEmail(request, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Builds the request body from flat arguments, including the XML attachment text and its
        ''' file name, which the customer operation lacks.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Private Function BeginSendmelbedorEmail(ByVal Key As String, ByVal EmailFrom As String, ByVal EmailTo As String, ByVal Subject As String, ByVal Body As String, ByVal XMLMessageAttachment As String, ByVal SMTPServer As String, ByVal XMLMessageAttachmentFilename As String, ByVal SMTPAuthenticationRequired As Boolean, ByVal SMTPUser As String, ByVal SMTPPsw As String, ByVal SMTPPort As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inValue As SendmelbedorEmailRequest = New SendmelbedorEmailRequest()
            inValue.Body = New SendmelbedorEmailRequestBody()
            inValue.Body.Key = Key
            inValue.Body.EmailFrom = EmailFrom
            inValue.Body.EmailTo = EmailTo
            inValue.Body.Subject = Subject
            inValue.Body.Body = Body
            inValue.Body.XMLMessageAttachment = XMLMessageAttachment
            inValue.Body.SMTPServer = SMTPServer
            inValue.Body.XMLMessageAttachmentFilename = XMLMessageAttachmentFilename
            inValue.Body.SMTPAuthenticationRequired = SMTPAuthenticationRequired
            inValue.Body.SMTPUser = SMTPUser
            inValue.Body.SMTPPsw = SMTPPsw
            inValue.Body.SMTPPort = SMTPPort
            ' The interface cast routes the call to the public message-based Begin instead of
            ' resolving to this private overload.
            Return CType(Me,melbedor.WebShop.Client.ejShop_ws.melbedorOfflineHostIntegrationSoap).BeginSendmelbedorEmail(inValue, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Named for the interface member so that it does not clash with the private Boolean
        ''' EndSendmelbedorEmail of the same signature.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ejShop_ws_melbedorOfflineHostIntegrationSoap_EndSendmelbedorEmail(ByVal result As System.IAsyncResult) As SendmelbedorEmailResponse Implements melbedorOfflineHostIntegrationSoap.EndSendmelbedorEmail
            Return MyBase.Channel.EndSendmelbedorEmail(result)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Private Function EndSendmelbedorEmail(ByVal result As System.IAsyncResult) As Boolean
            ' Unwraps the Boolean result. A response without a body throws here and the error
            ' reaches SendmelbedorEmailCompleted.
            Dim retVal As SendmelbedorEmailResponse = CType(Me,melbedor.WebShop.Client.ejShop_ws.melbedorOfflineHostIntegrationSoap).EndSendmelbedorEmail(result)
            Return retVal.Body.SendmelbedorEmailResult
        End Function
        
        ''' <summary>
        ''' Reads the twelve-element array from SendmelbedorEmailAsync; for example a call with
        ''' SMTPPort 587 leaves the boxed 587 at index 11, which the last line unboxes.
        ''' </summary>
        Private Function OnBeginSendmelbedorEmail(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim Key As String = CType(inValues(0),String)
            Dim EmailFrom As String = CType(inValues(1),String)
            Dim EmailTo As String = CType(inValues(2),String)
            Dim Subject As String = CType(inValues(3),String)
            Dim Body As String = CType(inValues(4),String)
            ' In this operation the attachment sits at index 5, the server at 6 and the attachment
            ' file name at 7, between Body and SMTPAuthenticationRequired. The indices must follow
            ' the array built in SendmelbedorEmailAsync, not the order of the request body fields,
            ' or values land in the wrong fields without any error.
            Dim XMLMessageAttachment As String = CType(inValues(5),String)
            Dim SMTPServer As String = CType(inValues(6),String)
            Dim XMLMessageAttachmentFilename As String = CType(inValues(7),String)
            ' Index 8 holds the boxed Boolean; reading it with a wrong index would turn a string
            ' into an InvalidCastException at runtime.
            Dim SMTPAuthenticationRequired As Boolean = CType(inValues(8),Boolean)
            Dim SMTPUser As String = CType(inValues(9),String)
            Dim SMTPPsw As String = CType(inValues(10),String)
            Dim SMTPPort As Integer = CType(inValues(11),Integer)
            Return Me.BeginSendmelbedorEmail(Key, EmailFrom, EmailTo, Subject, Body, XMLMessageAttachment, SMTPServer, XMLMessageAttachmentFilename, SMTPAuthenticationRequired, SMTPUser, SMTPPsw, SMTPPort, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Boxes the unwrapped Boolean into the Results array that InvokeAsync hands to the
        ''' completed callback.
        ''' </summary>
        Private Function OnEndSendmelbedorEmail(ByVal result As System.IAsyncResult) As Object()
            Dim SendmelbedorEmailResult As Boolean = Me.EndSendmelbedorEmail(result)
            Return New Object() {SendmelbedorEmailResult}
        End Function
        
        ''' <summary>
        ''' Builds the typed event arguments from Results, Error, Cancelled and UserState, and only
        ''' when a handler is attached.
        ''' </summary>
        Private Sub OnSendmelbedorEmailCompleted(ByVal state As Object)
            If (Not (Me.SendmelbedorEmailCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of melbedorOfflineHostIntegrationSoap).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of melbedorOfflineHostIntegrationSoap).InvokeAsyncCompletedEventArgs)
                RaiseEvent SendmelbedorEmailCompleted(Me, New SendmelbedorEmailCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Overload without userState; it forwards Nothing as the token.
        ''' </summary>
        Public Overloads Sub SendmelbedorEmailAsync(ByVal Key As String, ByVal EmailFrom As String, ByVal EmailTo As String, ByVal Subject As String, ByVal Body As String, ByVal XMLMessageAttachment As String, ByVal SMTPServer As String, ByVal XMLMessageAttachmentFilename As String, ByVal SMTPAuthenticationRequired As Boolean, ByVal SMTPUser As String, ByVal SMTPPsw As String, ByVal SMTPPort As Integer)
            Me.SendmelbedorEmailAsync(Key, EmailFrom, EmailTo, Subject, Body, XMLMessageAttachment, SMTPServer, XMLMessageAttachmentFilename, SMTPAuthenticationRequired, SMTPUser, SMTPPsw, SMTPPort, Nothing)
        End Sub
        
        ''' <summary>
        ''' Lazily caches the three delegates for this operation and then starts the call; the
        ''' method returns before the service answers.
        ''' </summary>
        Public Overloads Sub SendmelbedorEmailAsync(ByVal Key As String, ByVal EmailFrom As String, ByVal EmailTo As String, ByVal Subject As String, ByVal Body As String, ByVal XMLMessageAttachment As String, ByVal SMTPServer As String, ByVal XMLMessageAttachmentFilename As String, ByVal SMTPAuthenticationRequired As Boolean, ByVal SMTPUser As String, ByVal SMTPPsw As String, ByVal SMTPPort As Integer, ByVal userState As Object)
            If (Me.onBeginSendmelbedorEmailDelegate Is Nothing) Then
                Me.onBeginSendmelbedorEmailDelegate = AddressOf Me.OnBeginSendmelbedorEmail
            End If
            If (Me.onEndSendmelbedorEmailDelegate Is Nothing) Then
                Me.onEndSendmelbedorEmailDelegate = AddressOf Me.OnEndSendmelbedorEmail
            End If
            If (Me.onSendmelbedorEmailCompletedDelegate Is Nothing) Then
                Me.onSendmelbedorEmailCompletedDelegate = AddressOf Me.OnSendmelbedorEmailCompleted
            End If
            ' XMLMessageAttachment sits between Body and SMTPServer here, which is the order
            ' OnBeginSendmelbedorEmail relies on.
            MyBase.InvokeAsync(Me.onBeginSendmelbedorEmailDelegate, New Object() {Key, EmailFrom, EmailTo, Subject, Body, XMLMessageAttachment, SMTPServer, XMLMessageAttachmentFilename, SMTPAuthenticationRequired, SMTPUser, SMTPPsw, SMTPPort}, Me.onEndSendmelbedorEmailDelegate, Me.onSendmelbedorEmailCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Ignores inValues, since OpenAsync passes Nothing; the cast reaches ClientBase's
        ''' ICommunicationObject implementation, which opens the channel asynchronously.
        ''' </summary>
        Private Function OnBeginOpen(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return CType(Me,System.ServiceModel.ICommunicationObject).BeginOpen(callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Open yields no values, so Nothing is returned as Results.
        ''' </summary>
        Private Function OnEndOpen(ByVal result As System.IAsyncResult) As Object()
            CType(Me,System.ServiceModel.ICommunicationObject).EndOpen(result)
            Return Nothing
        End Function
        
        ''' <summary>
        ''' Uses the plain AsyncCompletedEventArgs because opening has no result to report.
        ''' </summary>
        Private Sub OnOpenCompleted(ByVal state As Object)
            If (Not (Me.OpenCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of melbedorOfflineHostIntegrationSoap).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of melbedorOfflineHostIntegrationSoap).InvokeAsyncCompletedEventArgs)
                RaiseEvent OpenCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub OpenAsync()
            Me.OpenAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Opens the connection without blocking; OpenCompleted then reports success or the error.
        ''' </summary>
        Public Overloads Sub OpenAsync(ByVal userState As Object)
            If (Me.onBeginOpenDelegate Is Nothing) Then
                Me.onBeginOpenDelegate = AddressOf Me.OnBeginOpen
            End If
            If (Me.onEndOpenDelegate Is Nothing) Then
                Me.onEndOpenDelegate = AddressOf Me.OnEndOpen
            End If
            If (Me.onOpenCompletedDelegate Is Nothing) Then
                Me.onOpenCompletedDelegate = AddressOf Me.OnOpenCompleted
            End If
            ' Nothing stands for the argument array because opening takes no inputs.
            MyBase.InvokeAsync(Me.onBeginOpenDelegate, Nothing, Me.onEndOpenDelegate, Me.onOpenCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Begins closing through ICommunicationObject; inValues is always Nothing from CloseAsync.
        ''' </summary>
        Private Function OnBeginClose(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return CType(Me,System.ServiceModel.ICommunicationObject).BeginClose(callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes the close; any failure raised by EndClose becomes Error in CloseCompleted.
        ''' </summary>
        Private Function OnEndClose(ByVal result As System.IAsyncResult) As Object()
            CType(Me,System.ServiceModel.ICommunicationObject).EndClose(result)
            Return Nothing
        End Function
        
        ''' <summary>
        ''' Forwards Error, Cancelled and UserState; a close produces no results.
        ''' </summary>
        Private Sub OnCloseCompleted(ByVal state As Object)
            If (Not (Me.CloseCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of melbedorOfflineHostIntegrationSoap).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of melbedorOfflineHostIntegrationSoap).InvokeAsyncCompletedEventArgs)
                RaiseEvent CloseCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub CloseAsync()
            Me.CloseAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Same lazy delegate caching as OpenAsync, then closes the channel without blocking the
        ''' caller.
        ''' </summary>
        Public Overloads Sub CloseAsync(ByVal userState As Object)
            If (Me.onBeginCloseDelegate Is Nothing) Then
                Me.onBeginCloseDelegate = AddressOf Me.OnBeginClose
            End If
            If (Me.onEndCloseDelegate Is Nothing) Then
                Me.onEndCloseDelegate = AddressOf Me.OnEndClose
            End If
            If (Me.onCloseCompletedDelegate Is Nothing) Then
                Me.onCloseCompletedDelegate = AddressOf Me.OnCloseCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginCloseDelegate, Nothing, Me.onEndCloseDelegate, Me.onCloseCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Supplies the nested channel class below, so every call made through MyBase.Channel goes
        ''' through its BeginInvoke/EndInvoke methods.
        ''' </summary>
        Protected Overrides Function CreateChannel() As melbedor.WebShop.Client.ejShop_ws.melbedorOfflineHostIntegrationSoap
            Return New melbedorOfflineHostIntegrationSoapClientChannel(Me)
        End Function
        
        ''' <summary>
        ''' Channel implementation that turns each interface call into a named operation invocation
        ''' on ChannelBase.
        ''' </summary>
        Private Class melbedorOfflineHostIntegrationSoapClientChannel
            Inherits System.ServiceModel.ClientBase(Of melbedor.WebShop.Client.ejShop_ws.melbedorOfflineHostIntegrationSoap).ChannelBase(Of melbedor.WebShop.Client.ejShop_ws.melbedorOfflineHostIntegrationSoap)
            Implements melbedor.WebShop.Client.ejShop_ws.melbedorOfflineHostIntegrationSoap
            
            Public Sub New(ByVal client As System.ServiceModel.ClientBase(Of melbedor.WebShop.Client.ejShop_ws.melbedorOfflineHostIntegrationSoap))
                MyBase.New(client)
            End Sub
            
            ''' <summary>
            ''' The request message is the single input argument; "SendCustomerEmail" must match the
            ''' contract's operation name, which is the Begin method name without its prefix.
            ''' </summary>
            Public Function BeginSendCustomerEmail(ByVal request As SendCustomerEmailRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements melbedorOfflineHostIntegrationSoap.BeginSendCustomerEmail
                Dim _args(0) As Object
                _args(0) = request
                Dim _result As System.IAsyncResult = MyBase.BeginInvoke("SendCustomerEmail", _args, callback, asyncState)
                Return _result
            End Function
            
            Public Function EndSendCustomerEmail(ByVal result As System.IAsyncResult) As SendCustomerEmailResponse Implements melbedorOfflineHostIntegrationSoap.EndSendCustomerEmail
                ' A zero-length array, since the operation has no ByRef or out parameters for
                ' EndInvoke to fill in.
                Dim _args(-1) As Object
                ' EndInvoke returns the deserialized reply as Object, or throws the fault; the
                ' cast restores the response message type.
                Dim _result As SendCustomerEmailResponse = CType(MyBase.EndInvoke("SendCustomerEmail", _args, result),SendCustomerEmailResponse)
                Return _result
            End Function
            
            ''' <summary>
            ''' Same wrapping as BeginSendCustomerEmail, keyed by the "SendmelbedorEmail" operation
            ''' name.
            ''' </summary>
            Public Function BeginSendmelbedorEmail(ByVal request As SendmelbedorEmailRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements melbedorOfflineHostIntegrationSoap.BeginSendmelbedorEmail
                Dim _args(0) As Object
                _args(0) = request
                Dim _result As System.IAsyncResult = MyBase.BeginInvoke("SendmelbedorEmail", _args, callback, asyncState)
                Return _result
            End Function
            
            ''' <summary>
            ''' Completes the attachment operation; the empty array again reflects that there are no
            ''' out parameters.
            ''' </summary>
            Public Function EndSendmelbedorEmail(ByVal result As System.IAsyncResult) As SendmelbedorEmailResponse Implements melbedorOfflineHostIntegrationSoap.EndSendmelbedorEmail
                Dim _args(-1) As Object
                Dim _result As SendmelbedorEmailResponse = CType(MyBase.EndInvoke("SendmelbedorEmail", _args, result),SendmelbedorEmailResponse)
                Return _result
            End Function
        End Class
    End Class
    
End Namespace
