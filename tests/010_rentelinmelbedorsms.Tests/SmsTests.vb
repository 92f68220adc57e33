Imports System.Net
Imports rentelin.melbedor.sms
Imports Forms = System.Windows.Forms
Imports Xunit

' The jobs of "melbedor sms" (010 with its providers 004 and 023) against the gateway and SOAP stand-ins.
Public Class SmsTests
    Implements IDisposable

    ''' <summary>
    ''' FreePort asks the OS for a loopback port that is free at this moment. The gateway then
    ''' listens there, so parallel test classes do not collide on a fixed port.
    ''' </summary>
    Private ReadOnly _port As Integer = FreePort()
    ''' <summary>
    ''' The gateway records each received SMS as a number/text pair in Messages. Dispose stops it
    ''' when the test instance ends.
    ''' </summary>
    Private ReadOnly _gateway As New SmsGateway.Gateway("http://localhost:" & _port & "/")

    Public Sub New()
        ' xUnit creates a new instance for each test, so every test starts in de-DE. Under a
        ' German culture a national number becomes international (0171… becomes +49171…). The
        ' en-US test shows that other cultures keep the digits as typed.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        ' An empty WebProxy sends requests directly. The SOAP and unreachable tests replace it
        ' with a proxy on a local port, so the provider's request lands there whatever host it
        ' names.
        WebRequest.DefaultWebProxy = New WebProxy()
        ' The VisualGSMLite provider reads its target URL from SMS_EXECPATH, here the gateway's
        ' /gsm path.
        Environment.SetEnvironmentVariable("SMS_EXECPATH", "http://localhost:" & _port & "/gsm")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _gateway.Stop()
    End Sub

    Private Shared Function FreePort() As Integer
        ' Port 0 makes the OS pick a free port. Stopping the listener at once releases the port
        ' for the real server to bind.
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function

    <Fact>
    Public Sub Send_ThroughGsmGateway_ArrivesInternational()
        ' The number is reduced to digits and the leading 0 is replaced by +49: "0171 / 765 43-21"
        ' becomes "01717654321" and then "+491717654321". The ampersand in the text must arrive
        ' unchanged, so the provider has to encode it in the request.
        melbedor.SmsCommand.Run({"VisualGSMLite", "0171 / 765 43-21", "Hallo & Welt"})

        Assert.Equal({New KeyValuePair(Of String, String)("+491717654321", "Hallo & Welt")}, _gateway.Messages)
    End Sub

    <Fact>
    Public Sub Send_Through4allsms_ArrivesAtSoapService()
        Dim soapPort = FreePort()
        Dim service As New FourAllSmsService.Service("http://+:" & soapPort & "/")
        WebRequest.DefaultWebProxy = New WebProxy("http://localhost:" & soapPort)
        ' The sender is normalized like the recipient: "0170 1234567" becomes "+491701234567" in
        ' field 2 of the message. It is cleared in Finally because environment variables are
        ' process-wide and would leak into later tests.
        Environment.SetEnvironmentVariable("SMS_FROM", "0170 1234567")
        Try
            melbedor.SmsCommand.Run({"fourallsms", "(0171) 7654321", "Grüße"})
        Finally
            Environment.SetEnvironmentVariable("SMS_FROM", Nothing)
            service.Stop()
        End Try

        ' The service records one message with six fields: sender at index 2, recipient at 3, text
        ' at 4. The umlauts in the text must survive the SOAP round trip.
        Assert.Equal({"", "", "+491701234567", "+491717654321", "Grüße", "false"}, Assert.Single(service.Messages))
    End Sub

    <Fact>
    Public Sub List_ShowsBothProviders()
        Dim output As New IO.StringWriter()
        ' Run with no arguments prints one tab-separated line per provider: name, DLL and maximum
        ' length. Console.Out is restored in Finally so a failing Run does not leave later output
        ' captured.
        Dim previous = Console.Out
        Console.SetOut(output)
        Try
            melbedor.SmsCommand.Run({})
        Finally
            Console.SetOut(previous)
        End Try

        Assert.Contains("VisualGSMLite" & vbTab & "rentelin.melbedor.sms.VisualGSMLite.dll" & vbTab & "160", output.ToString())
        Assert.Contains("fourallsms" & vbTab & "rentelin.melbedor.sms.fourallsms.dll" & vbTab & "600", output.ToString())
    End Sub

    <Fact>
    Public Sub Send_WithoutText_DialogCountsAndStopsAtMaxSize()
        Dim shown As frmMessage = Nothing
        ' Without a text argument, Run shows frmMessage and blocks in its message loop. Idle fires
        ' from that loop. The shown guard makes the handler type and click Send only once, even
        ' though Idle keeps firing until the form closes.
        Dim onIdle As EventHandler = Sub()
                                         If shown IsNot Nothing OrElse Forms.Application.OpenForms.Count = 0 Then Return
                                         shown = CType(Forms.Application.OpenForms(0), frmMessage)
                                         shown.txtMessage.Text = "Hallo"
                                         shown.cmdSend.PerformClick()
                                     End Sub
        AddHandler Forms.Application.Idle, onIdle
        Try
            melbedor.SmsCommand.Run({"VisualGSMLite", "0171 7654321"})
        Finally
            RemoveHandler Forms.Application.Idle, onIdle
        End Try

        ' The dialog takes the provider's limit of 160 both as a label and as the text box's
        ' MaxLength. lblLenCur counts the five characters of "Hallo".
        Assert.Equal("160", shown.lblLenMax.Text)
        Assert.Equal(160, shown.txtMessage.MaxLength)
        Assert.Equal("5", shown.lblLenCur.Text)
        Assert.Equal("Hallo", Assert.Single(_gateway.Messages).Value)
    End Sub

    <Fact>
    Public Sub Send_ShortNumber_SendsEmptyNumber()
        ' "0171" is too short to be a number, so the provider sends an empty number instead of
        ' skipping the message.
        melbedor.SmsCommand.Run({"VisualGSMLite", "0171", "x"})

        Assert.Equal("", Assert.Single(_gateway.Messages).Key)
    End Sub

    <Fact>
    Public Sub Send_OutsideTheGermanLocales_KeepsTheWholeNumber()
        ' This overrides the constructor's de-DE for this test only. Here "0170 1234567" loses
        ' only its space and keeps its leading 0.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        melbedor.SmsCommand.Run({"VisualGSMLite", "0170 1234567", "x"})

        Assert.Equal("01701234567", Assert.Single(_gateway.Messages).Key)
    End Sub

    <Fact>
    Public Sub Send_ServiceUnreachable_Throws()
        ' A newly freed port has no listener, so the HTTP call to the gateway fails with a
        ' WebException rather than being swallowed.
        Environment.SetEnvironmentVariable("SMS_EXECPATH", "http://localhost:" & FreePort() & "/gsm")
        Assert.Throws(Of WebException)(Function() melbedor.SmsCommand.Run({"VisualGSMLite", "0171 7654321", "x"}))

        ' The SOAP provider goes through the default proxy. Pointing the proxy at a dead port
        ' makes its call fail the same way.
        WebRequest.DefaultWebProxy = New WebProxy("http://localhost:" & FreePort())
        Assert.Throws(Of WebException)(Function() melbedor.SmsCommand.Run({"fourallsms", "0171 7654321", "x"}))
    End Sub

    <Fact>
    Public Sub Send_MissingProviderDll_SendsNothing()
        ' An unknown provider name makes Run return 0 without sending anything.
        Assert.Equal(0, melbedor.SmsCommand.Run({"NoSuchProvider", "0171 7654321", "x"}))

        Assert.Empty(_gateway.Messages)
    End Sub

End Class
