' Defines the message types for the SendmelbedorEmail operation and the event arguments for
' asynchronous calls that complete with a Boolean. A caller fills a SendmelbedorEmailRequestBody.
' The reply arrives as SendmelbedorEmailResponse, whose single body member is a
' SendmelbedorEmailResponseBody carrying the Boolean outcome. Both CompletedEventArgs classes keep
' the raw results array from an asynchronous call and expose its first element as a Boolean, but
' only after checking whether the call failed or was cancelled. The types share no state.
Namespace ejShop_ws
    
    ''' <summary>
    ''' Request payload for SendmelbedorEmail. The namespace and each member's Order set the element
    ''' names and order on the wire, so they must match the service contract exactly.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://tempuri.org/")>  _
    Public Class SendmelbedorEmailRequestBody
        
        ''' <summary>
        ''' With EmitDefaultValue false, a string left as Nothing is omitted from the message
        ''' entirely instead of being sent as an empty or nil element. The same applies to every
        ''' string member below.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public Key As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public EmailFrom As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public EmailTo As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public Subject As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public Body As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public XMLMessageAttachment As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=6)>  _
        Public SMTPServer As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=7)>  _
        Public XMLMessageAttachmentFilename As String
        
        ''' <summary>
        ''' This has no EmitDefaultValue false, so the element is always written, and False goes on
        ''' the wire when the flag is not set.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=8)>  _
        Public SMTPAuthenticationRequired As Boolean
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=9)>  _
        Public SMTPUser As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=10)>  _
        Public SMTPPsw As String
        
        ''' <summary>
        ''' This is always serialized, so an unset port is sent as 0 rather than left out.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=11)>  _
        Public SMTPPort As Integer
        
        ''' <summary>
        ''' Here the strings stay Nothing and are omitted, the flag is False and the port is 0.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The parameters follow the same sequence as the members' Order values 0 to 11, and each
        ''' one is copied into the field of the same name.
        ''' </summary>
        Public Sub New(ByVal Key As String, ByVal EmailFrom As String, ByVal EmailTo As String, ByVal Subject As String, ByVal Body As String, ByVal XMLMessageAttachment As String, ByVal SMTPServer As String, ByVal XMLMessageAttachmentFilename As String, ByVal SMTPAuthenticationRequired As Boolean, ByVal SMTPUser As String, ByVal SMTPPsw As String, ByVal SMTPPort As Integer)
            MyBase.New
            Me.Key = Key
            Me.EmailFrom = EmailFrom
            Me.EmailTo = EmailTo
            Me.Subject = Subject
            Me.Body = Body
            Me.XMLMessageAttachment = XMLMessageAttachment
            Me.SMTPServer = SMTPServer
            Me.XMLMessageAttachmentFilename = XMLMessageAttachmentFilename
            Me.SMTPAuthenticationRequired = SMTPAuthenticationRequired
            Me.SMTPUser = SMTPUser
            Me.SMTPPsw = SMTPPsw
            Me.SMTPPort = SMTPPort
        End Sub
    End Class
    
    ''' <summary>
    ''' This is an unwrapped message contract, so there is no extra wrapper element around the body
    ''' member in the SOAP body.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SendmelbedorEmailResponse
        
        ''' <summary>
        ''' The element name and namespace here must match the reply element the service sends, or
        ''' deserialization will not find the body.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SendmelbedorEmailResponse", Namespace:="http://tempuri.org/", Order:=0)>  _
        Public Body As rentelin.melbedor.WebShop.Client.ejShop_ws.SendmelbedorEmailResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As rentelin.melbedor.WebShop.Client.ejShop_ws.SendmelbedorEmailResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://tempuri.org/")>  _
    Public Class SendmelbedorEmailResponseBody
        
        ''' <summary>
        ''' Without EmitDefaultValue false, the result element is always present, and False is
        ''' written explicitly.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public SendmelbedorEmailResult As Boolean
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal SendmelbedorEmailResult As Boolean)
            MyBase.New
            Me.SendmelbedorEmailResult = SendmelbedorEmailResult
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")>  _
    Public Class SendCustomerEmailCompletedEventArgs
            Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This array is kept exactly as passed in. Result reads only index 0, so on success the
        ''' array needs at least one element that converts to Boolean.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                ' This throws if the base arguments record an error or a cancellation, so results
                ' is never read in those cases and may then be Nothing.
                Me.RaiseExceptionIfNecessary
                ' CType from Object to Boolean yields False when the element is Nothing, and it
                ' throws when the element is a value that cannot convert.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' This follows the same pattern as SendCustomerEmailCompletedEventArgs: Result rethrows
    ''' failure or cancellation first, then reads results(0) as a Boolean.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")>  _
    Public Class SendmelbedorEmailCompletedEventArgs
            Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

End Namespace
