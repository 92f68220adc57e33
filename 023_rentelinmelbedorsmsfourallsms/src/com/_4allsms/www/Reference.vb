Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com._4allsms.www
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="sendsms1Soap", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class sendsms1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback for SendMessagesAsync. It is created on the first async call and
        ''' reused by later ones, so every completion goes through OnSendMessagesOperationCompleted.
        ''' </summary>
        Private SendMessagesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for SendMessagesDecodeAsync. Like the field above, it is created on
        ''' first use and then reused.
        ''' </summary>
        Private SendMessagesDecodeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Records whether the credential choice counts as explicit. When it is False, the
        ''' credentials were switched on automatically for a localhost URL, and the Url setter may
        ''' turn them off again.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' This goes through the shadowing Url setter. The base Url is not yet set, so
            ' IsLocalFileSystemWebService returns False for it and the setter only stores the
            ' value.
            Me.Url = "http://www.4allsms.com/sendsms.asmx"
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment goes through the shadowing UseDefaultCredentials setter, which
                ' sets the flag to True as a side effect.
                Me.UseDefaultCredentials = true
                ' This must come after the line above, because it undoes that side effect. A False
                ' flag marks the credentials as automatic, so a later move to a non-local URL can
                ' drop them.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local address the flag is set to True without changing the
                ' credentials, so later Url changes never reset UseDefaultCredentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that switching away from a local endpoint can undo the automatic
        ''' credentials.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Credentials are dropped only when all three hold: the old URL is local, the
                ' credentials were automatic, and the new URL is not local. For example, moving
                ' from localhost:8080 to a remote host after a local start sets
                ' UseDefaultCredentials to False.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property so that any assignment from outside is recorded as explicit,
        ''' which protects it from the Url setter.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event SendMessagesCompleted As SendMessagesCompletedEventHandler
        
        '''<remarks/>
        Public Event SendMessagesDecodeCompleted As SendMessagesDecodeCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendMessages", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendMessages(ByVal Login As String, ByVal password As String, ByVal FromGSMnr As String, ByVal ToGSMnr As String, ByVal Message As String, ByVal SP As Boolean) As String
            ' Invoke sends the six arguments, in this order, as one wrapped SOAP request and
            ' blocks until the reply arrives. Element 0 holds the returned string, and a SOAP
            ' fault is raised as an exception.
            Dim results() As Object = Me.Invoke("SendMessages", New Object() {Login, password, FromGSMnr, ToGSMnr, Message, SP})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginSendMessages(ByVal Login As String, ByVal password As String, ByVal FromGSMnr As String, ByVal ToGSMnr As String, ByVal Message As String, ByVal SP As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the same call without blocking. The IAsyncResult it returns must be passed to
            ' EndSendMessages to get the reply.
            Return Me.BeginInvoke("SendMessages", New Object() {Login, password, FromGSMnr, ToGSMnr, Message, SP}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndSendMessages(ByVal asyncResult As System.IAsyncResult) As String
            ' EndInvoke waits if the call is still running and rethrows any error that occurred
            ' during it.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SendMessagesAsync(ByVal Login As String, ByVal password As String, ByVal FromGSMnr As String, ByVal ToGSMnr As String, ByVal Message As String, ByVal SP As Boolean)
            ' Uses Nothing as the user state.
            Me.SendMessagesAsync(Login, password, FromGSMnr, ToGSMnr, Message, SP, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SendMessagesAsync(ByVal Login As String, ByVal password As String, ByVal FromGSMnr As String, ByVal ToGSMnr As String, ByVal Message As String, ByVal SP As Boolean, ByVal userState As Object)
            ' Creates the delegate only once and reuses it afterwards.
            If (Me.SendMessagesOperationCompleted Is Nothing) Then
                Me.SendMessagesOperationCompleted = AddressOf Me.OnSendMessagesOperationCompleted
            End If
            ' InvokeAsync returns at once. On completion it calls the cached callback, which
            ' raises SendMessagesCompleted, and userState identifies this call for that event and
            ' for CancelAsync.
            Me.InvokeAsync("SendMessages", New Object() {Login, password, FromGSMnr, ToGSMnr, Message, SP}, Me.SendMessagesOperationCompleted, userState)
        End Sub
        
        Private Sub OnSendMessagesOperationCompleted(ByVal arg As Object)
            ' When no handler is attached, the outcome, including any error, is discarded.
            If (Not (Me.SendMessagesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Copies the results, error, cancelled flag and user state into the typed args.
                ' Its Result property rethrows the error.
                RaiseEvent SendMessagesCompleted(Me, New SendMessagesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendMessagesDecode", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendMessagesDecode(ByVal Login As String, ByVal password As String, ByVal FromGSMnr As String, ByVal ToGSMnr As String, ByVal Message As String, ByVal SP As Boolean) As String
            ' Same argument list and return handling as SendMessages, but it sends the
            ' SendMessagesDecode SOAP action.
            Dim results() As Object = Me.Invoke("SendMessagesDecode", New Object() {Login, password, FromGSMnr, ToGSMnr, Message, SP})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginSendMessagesDecode(ByVal Login As String, ByVal password As String, ByVal FromGSMnr As String, ByVal ToGSMnr As String, ByVal Message As String, ByVal SP As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Asynchronous start of SendMessagesDecode. Pass the IAsyncResult to
            ' EndSendMessagesDecode.
            Return Me.BeginInvoke("SendMessagesDecode", New Object() {Login, password, FromGSMnr, ToGSMnr, Message, SP}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndSendMessagesDecode(ByVal asyncResult As System.IAsyncResult) As String
            ' Waits for the call to finish and rethrows any error it raised.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SendMessagesDecodeAsync(ByVal Login As String, ByVal password As String, ByVal FromGSMnr As String, ByVal ToGSMnr As String, ByVal Message As String, ByVal SP As Boolean)
            ' Uses Nothing as the user state.
            Me.SendMessagesDecodeAsync(Login, password, FromGSMnr, ToGSMnr, Message, SP, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SendMessagesDecodeAsync(ByVal Login As String, ByVal password As String, ByVal FromGSMnr As String, ByVal ToGSMnr As String, ByVal Message As String, ByVal SP As Boolean, ByVal userState As Object)
            ' Creates the delegate only once.
            If (Me.SendMessagesDecodeOperationCompleted Is Nothing) Then
                Me.SendMessagesDecodeOperationCompleted = AddressOf Me.OnSendMessagesDecodeOperationCompleted
            End If
            ' Returns at once. Completion goes to OnSendMessagesDecodeOperationCompleted.
            Me.InvokeAsync("SendMessagesDecode", New Object() {Login, password, FromGSMnr, ToGSMnr, Message, SP}, Me.SendMessagesDecodeOperationCompleted, userState)
        End Sub
        
        Private Sub OnSendMessagesDecodeOperationCompleted(ByVal arg As Object)
            ' Without handlers, the result and any error are dropped.
            If (Not (Me.SendMessagesDecodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the outcome in the Decode-specific args type.
                RaiseEvent SendMessagesDecodeCompleted(Me, New SendMessagesDecodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending async call that was started with this userState.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns True only for the host localhost, in any letter case, on port 1024 or higher.
        ''' For example, localhost:8080 gives True and localhost:80 gives False. Nothing gives
        ''' False, and a string that is not an absolute URI makes New Uri throw UriFormatException.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class SendMessagesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw result array of the completed call. Only element 0 is read.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' RaiseExceptionIfNecessary throws if the call failed or was cancelled, so Result
                ' never returns a value from a failed call.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class SendMessagesDecodeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw result array. Only element 0 is read.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws for a failed or cancelled call before the result is read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub SendMessagesCompletedEventHandler(ByVal sender As Object, ByVal e As SendMessagesCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub SendMessagesDecodeCompletedEventHandler(ByVal sender As Object, ByVal e As SendMessagesDecodeCompletedEventArgs)
    
End Namespace
