' Defines the SOAP message shapes a client uses to call two email operations and read back one
' result flag. Each request and response class carries a single Body member, and that member's
' class holds the actual fields as an ordered data contract. Because the message contracts are
' unwrapped, the body member's element name becomes the operation's element on the wire. A caller
' builds a body object, puts it in the matching request, and reads the Boolean result from the
' response body.
Option Strict On
Option Explicit On

Imports System.Runtime.Serialization

Namespace ejShop_ws
    
    ''' <summary>
    ''' With IsWrapped set to false, no extra wrapper element is added around the body, so the one
    ''' member below supplies the message's body element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SendCustomerEmailRequest
        
        ''' <summary>
        ''' The element is named SendCustomerEmail in the declared namespace; Order 0 places it
        ''' first, and it is the only body member.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SendCustomerEmail", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As SendCustomerEmailRequestBody
        
        ''' <summary>
        ''' Leaves Body as Nothing, so it must be assigned before the request is sent.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As SendCustomerEmailRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' The Order values 0 through 9 fix the XML element order, so renumbering or reordering members
    ''' changes the message layout the service expects.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class SendCustomerEmailRequestBody
        
        ''' <summary>
        ''' EmitDefaultValue false means a Nothing string is left out of the message entirely. Every
        ''' String member in this class uses the same setting.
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
        Public SMTPServer As String
        
        ''' <summary>
        ''' This Boolean has no EmitDefaultValue setting, so it is always written, including when it
        ''' is False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=6)>  _
        Public SMTPAuthenticationRequired As Boolean
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=7)>  _
        Public SMTPUser As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=8)>  _
        Public SMTPPsw As String
        
        ''' <summary>
        ''' Always written; if never assigned it goes out as 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=9)>  _
        Public SMTPPort As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns all ten fields from parameters given in the same order as their Order values, so
        ''' argument position matches element position.
        ''' </summary>
        Public Sub New(ByVal Key As String, ByVal EmailFrom As String, ByVal EmailTo As String, ByVal Subject As String, ByVal Body As String, ByVal SMTPServer As String, ByVal SMTPAuthenticationRequired As Boolean, ByVal SMTPUser As String, ByVal SMTPPsw As String, ByVal SMTPPort As Integer)
            MyBase.New
            Me.Key = Key
            Me.EmailFrom = EmailFrom
            Me.EmailTo = EmailTo
            Me.Subject = Subject
            Me.Body = Body
            Me.SMTPServer = SMTPServer
            Me.SMTPAuthenticationRequired = SMTPAuthenticationRequired
            Me.SMTPUser = SMTPUser
            Me.SMTPPsw = SMTPPsw
            Me.SMTPPort = SMTPPort
        End Sub
    End Class
    
    ''' <summary>
    ''' Unwrapped like the request, so the response body element is SendCustomerEmailResponse.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SendCustomerEmailResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SendCustomerEmailResponse", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As SendCustomerEmailResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As SendCustomerEmailResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class SendCustomerEmailResponseBody
        
        ''' <summary>
        ''' Always serialized; a body built with the parameterless constructor reports False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public SendCustomerEmailResult As Boolean
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal SendCustomerEmailResult As Boolean)
            MyBase.New
            Me.SendCustomerEmailResult = SendCustomerEmailResult
        End Sub
    End Class
    
    ''' <summary>
    ''' This has the same unwrapped shape as SendCustomerEmailRequest, with SendmelbedorEmail as the
    ''' body element name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SendmelbedorEmailRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SendmelbedorEmail", [Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Body As SendmelbedorEmailRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the given body as is, and Nothing is accepted here.
        ''' </summary>
        Public Sub New(ByVal Body As SendmelbedorEmailRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
End Namespace
