''' <summary>
''' Sends SMS messages through the sendsms1 SOAP proxy behind the SMSProvider interface. The
''' constructor calls InitProps to clear the login, password and sender number. The host program
''' must set these through the properties before calling Send, because Send reads the fields at call
''' time. The remaining members return fixed descriptive values, except ProviderDllName, which
''' reports the file name of the assembly that contains this class.
''' </summary>
Friend Class Provider
    Implements SMSProvider
    ' Maybe it's a little bit overhead here, to change the shared sub's to non shared,
    ' but let it be that way because it's easier in the main program!
    Private pLogin As String
    Private pFromNumber As String
    Private pPassword As String
    Private pExecPath As String

    Public ReadOnly Property Description() As String Implements SMSProvider.Description
        Get
            Return "For more information see www.4allsms.com"
        End Get
    End Property

    Public Property FromNumber() As String Implements SMSProvider.FromNumber
        Get
            Return pFromNumber
        End Get
        Set(ByVal Value As String)
            pFromNumber = Value
        End Set
    End Property

    Public Property Login() As String Implements SMSProvider.Login
        Get
            Return pLogin
        End Get
        Set(ByVal Value As String)
            pLogin = Value
        End Set
    End Property


    Public ReadOnly Property Manufactor() As String Implements SMSProvider.Manufactor
        Get
            Return "4all Solutions bvba"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements SMSProvider.Name
        Get
            Return "fourallsms"
        End Get
    End Property

    Public Property Password() As String Implements SMSProvider.Password
        Get
            Return pPassword
        End Get
        Set(ByVal Value As String)
            pPassword = Value
        End Set
    End Property

    Public Sub Send(ByVal Number As String, ByVal Message As String) Implements SMSProvider.Send
        Dim myService As com._4allsms.www.sendsms1 = New com._4allsms.www.sendsms1()
        ' A new proxy is created for each message, and the call blocks until the service replies.
        ' Exceptions from the SOAP call reach the caller. The service's return string is not used,
        ' and SP is always False.
        myService.SendMessages(pLogin, pPassword, pFromNumber, Number, Message, False)
    End Sub

    ' Infos:
    ' http://www.4allsms.com/
    Public ReadOnly Property WebInformation() As String Implements SMSProvider.WebInformation
        Get
            Return "www.4allsms.com"
        End Get
    End Property

    ReadOnly Property MaxSize() As Integer Implements SMSProvider.MaxSize
        Get
            ' Fixed limit reported to callers through the interface.
            Return 600
        End Get
    End Property

    Property ExecPath() As String Implements SMSProvider.ExecPath
        Get
            Return pExecPath
        End Get
        Set(ByVal Value As String)
            pExecPath = Value
        End Set
    End Property

    Sub InitProps()
        pLogin = ""
        pFromNumber = ""
        pPassword = ""
        ' ExecPath is only a placeholder text, because Send calls a web service rather than
        ' running a program.
        pExecPath = "<not required>"
    End Sub

    Sub New()
        InitProps()
    End Sub ' New

    ReadOnly Property CharTable() As String Implements SMSProvider.CharTable
        Get
            ' Fixed character set reported to callers.
            Return ChrW(8) & "0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJ" & _
                   "KLMNOPQRSTUVWXYZ/?!" & Chr(34) & "#%&()*+,-:;<=>.$@ " & _
                   "ßäöüÄÖÜé"
        End Get
    End Property

    ReadOnly Property ProviderDllName() As String Implements SMSProvider.ProviderDLLName
        Get
            ' Reads the location of the running assembly and keeps only the file name, without the
            ' directory.
            Return New System.IO.FileInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).Name
        End Get
    End Property
End Class
