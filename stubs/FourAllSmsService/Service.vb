' Stand-in for the 4allsms SOAP service (sendsms.asmx, namespace http://tempuri.org/) that part 023
' calls: it answers SendMessages, records each message and prints it as "from<TAB>to<TAB>text".
' The client's URL is fixed, so a run reaches this service as its HTTP proxy (http_proxy).
Imports System.Net
Imports System.Xml.Linq

Public Class Service
    Private Shared ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Shared ReadOnly Tempuri As XNamespace = "http://tempuri.org/"
    Private ReadOnly _listener As New HttpListener()
    ''' <summary>Each message as Login, password, FromGSMnr, ToGSMnr, Message, SP.</summary>
    Public ReadOnly Messages As New List(Of String())
    Public Event MessageReceived(ByVal fields() As String)

    ''' <summary>Listens on the prefix (e.g. "http://+:8021/") until Stop.</summary>
    Public Sub New(ByVal prefix As String)
        _listener.Prefixes.Add(prefix)
        _listener.Start()
        Dim t As New Threading.Thread(AddressOf Listen)
        t.IsBackground = True
        t.Start()
    End Sub

    Private Sub Listen()
        Do While _listener.IsListening
            Dim ctx As HttpListenerContext
            Try
                ctx = _listener.GetContext()
            Catch ex As HttpListenerException
                Exit Do
            Catch ex As ObjectDisposedException
                Exit Do
            End Try
            Dim reply As XElement
            Try
                Dim call_ = XDocument.Load(ctx.Request.InputStream).Root.Element(Soap + "Body").Element(Tempuri + "SendMessages")
                Dim fields() As String = Array.ConvertAll(New String() {"Login", "password", "FromGSMnr", "ToGSMnr", "Message", "SP"}, Function(n) CStr(call_.Element(Tempuri + n)))
                Dim count As Integer
                SyncLock Messages
                    Messages.Add(fields)
                    count = Messages.Count
                End SyncLock
                RaiseEvent MessageReceived(fields)
                reply = New XElement(Tempuri + "SendMessagesResponse", New XElement(Tempuri + "SendMessagesResult", count.ToString()))
            Catch ex As Exception
                ctx.Response.StatusCode = 500
                reply = New XElement(Soap + "Fault", New XElement("faultcode", "soap:Client"), New XElement("faultstring", ex.Message))
            End Try
            ctx.Response.ContentType = "text/xml; charset=utf-8"
            Dim body = Text.Encoding.UTF8.GetBytes(New XElement(Soap + "Envelope", New XAttribute(XNamespace.Xmlns + "soap", Soap), New XElement(Soap + "Body", reply)).ToString())
            ctx.Response.OutputStream.Write(body, 0, body.Length)
            ctx.Response.Close()
        Loop
    End Sub

    Public Sub [Stop]()
        _listener.Close()
    End Sub

    ''' <summary>FourAllSmsService.exe [prefix]: runs until Enter or the end of input.</summary>
    Public Shared Sub Main(ByVal args() As String)
        Dim prefix As String = If(args.Length > 0, args(0), "http://+:8021/")
        Dim s As New Service(prefix)
        AddHandler s.MessageReceived, Sub(f) Console.WriteLine(f(2) & vbTab & f(3) & vbTab & f(4))
        Console.WriteLine("4allsms service stand-in listening on " & prefix)
        If Console.ReadLine() Is Nothing Then Threading.Thread.Sleep(Threading.Timeout.Infinite)
        s.Stop()
    End Sub
End Class
