' Stand-in for the GSM gateway program that part 004 (VisualGSMLite) calls over HTTP: it takes
' GET <ExecPath>?N=<number>&M=<text>, records each message and prints it as "number<TAB>text".
Imports System.Net

Public Class Gateway
    Private ReadOnly _listener As New HttpListener()
    Public ReadOnly Messages As New List(Of KeyValuePair(Of String, String))
    Public Event MessageReceived(ByVal number As String, ByVal text As String)

    ''' <summary>Listens on the prefix (e.g. "http://localhost:8020/") until Stop.</summary>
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
            Dim query = Web.HttpUtility.ParseQueryString(ctx.Request.Url.Query)
            Dim ok As Boolean = query("N") IsNot Nothing AndAlso query("M") IsNot Nothing
            If ok Then
                SyncLock Messages
                    Messages.Add(New KeyValuePair(Of String, String)(query("N"), query("M")))
                End SyncLock
                RaiseEvent MessageReceived(query("N"), query("M"))
            End If
            ctx.Response.StatusCode = If(ok, 200, 400)
            Dim reply = Text.Encoding.ASCII.GetBytes(If(ok, "OK", "N and M required"))
            ctx.Response.OutputStream.Write(reply, 0, reply.Length)
            ctx.Response.Close()
        Loop
    End Sub

    Public Sub [Stop]()
        _listener.Close()
    End Sub

    ''' <summary>SmsGateway.exe [prefix]: runs until Enter or the end of input.</summary>
    Public Shared Sub Main(ByVal args() As String)
        Dim g As New Gateway(If(args.Length > 0, args(0), "http://localhost:8020/"))
        AddHandler g.MessageReceived, Sub(n, m) Console.WriteLine(n & vbTab & m)
        Console.WriteLine("GSM gateway stand-in listening on " & If(args.Length > 0, args(0), "http://localhost:8020/"))
        If Console.ReadLine() Is Nothing Then Threading.Thread.Sleep(Threading.Timeout.Infinite)
        g.Stop()
    End Sub
End Class
