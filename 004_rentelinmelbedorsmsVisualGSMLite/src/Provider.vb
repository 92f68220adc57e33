' Sends SMS messages through an HTTP gateway whose base address is held in ExecPath, putting the
' URL-encoded number and text into N and M query parameters. The constructor runs InitProps, which
' sets login, sender and password to placeholder text and clears ExecPath, so ExecPath must be
' assigned before Send is called. Send never reads Login, FromNumber or Password. The remaining
' properties return fixed values that describe the provider to its host.
Imports System.Web

Class Provider
Implements rentelin.melbedor.sms.SMSProvider


    Private pLogin As String
    Private pFromNumber As String
    Private pPassword As String
    Private pExecPath As String


    Public ReadOnly Property Description() As String Implements rentelin.melbedor.sms.SMSProvider.Description
        Get
            Return "For more information see http://www.visualtron.com"
        End Get
    End Property

    Public Property FromNumber() As String Implements rentelin.melbedor.sms.SMSProvider.FromNumber
        Get
            Return pFromNumber
        End Get
        Set(ByVal Value As String)
            pFromNumber = Value
        End Set
    End Property

    Public Property Login() As String Implements rentelin.melbedor.sms.SMSProvider.Login
        Get
            Return pLogin
        End Get
        Set(ByVal Value As String)
            pLogin = Value
        End Set
    End Property

    Public ReadOnly Property Manufactor() As String Implements rentelin.melbedor.sms.SMSProvider.Manufactor
        Get
            Return "visualtron"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements rentelin.melbedor.sms.SMSProvider.Name
        Get
            Return "VisualGSMLite"
        End Get
    End Property

    Public Property Password() As String Implements rentelin.melbedor.sms.SMSProvider.Password
        Get
            Return pPassword
        End Get
        Set(ByVal Value As String)
            pPassword = Value
        End Set
    End Property

    Public Sub Send(ByVal Number As String, ByVal Message As String) Implements rentelin.melbedor.sms.SMSProvider.Send
        ' For example, number "+49 1" and message "Hi there" become "?N=%2b49+1&M=Hi+there",
        ' because UrlEncode turns "+" into "%2b" and spaces into "+".
        Dim param = String.Format("?N={0}&M={1}", HttpUtility.UrlEncode(Number), HttpUtility.UrlEncode(Message))

        ' The query is appended directly to ExecPath, so ExecPath should be a base address without
        ' a query string of its own.
        Dim url As New UriBuilder(pExecPath & param)
        Dim req As Net.WebClient = New Net.WebClient
        ' A failed request is passed on to the caller, so Send throws when the gateway cannot
        ' be reached.
        Try

            ' The response body is discarded, so only an exception tells the caller that sending
            ' failed.
            req.DownloadData(url.ToString)

        Finally
            req.Dispose()
        End Try
    End Sub


    Public ReadOnly Property WebInformation() As String Implements rentelin.melbedor.sms.SMSProvider.WebInformation
        Get
            Return "www.visualtron.com"
        End Get
    End Property

    Public ReadOnly Property MaxSize() As Integer Implements rentelin.melbedor.sms.SMSProvider.MaxSize
        Get
            ' Send does not enforce this limit and passes longer text on unchanged.
            Return 160
        End Get
    End Property

    Public Property ExecPath() As String Implements rentelin.melbedor.sms.SMSProvider.ExecPath
        Get
            Return Me.pExecPath
        End Get
        Set(ByVal Value As String)
            pExecPath = Value
        End Set
    End Property
    ''' <summary>
    ''' Also called by the constructor.
    ''' </summary>
    Public Sub InitProps()
        pLogin = "<not required>"
        pFromNumber = "<not required>"
        pPassword = "<not required>"

        pExecPath = ""
    End Sub
    Public Sub New()
        InitProps()
    End Sub
    Public ReadOnly Property CharTable() As String Implements rentelin.melbedor.sms.SMSProvider.CharTable
        Get
            ' Send does not check messages against this character set.
            Return Chr(8) & "0123456789" _
            & "abcdefghijklmnopqrstuvwxyz" _
            & "ABCDEFGHIJKLMNOPQRSTUVWXYZ" _
            & "/?!""#%&()*+,-:;<=>.$@ "
        End Get
    End Property

    Public ReadOnly Property ProviderDllName() As String Implements rentelin.melbedor.sms.SMSProvider.ProviderDllName
        Get
            ' Only the file name of this assembly's load location is returned, without its
            ' directory.
            Dim fi As New System.IO.FileInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
            Return fi.Name
        End Get
    End Property
End Class
