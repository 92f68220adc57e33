''' <summary>
''' melbedor sms: lists the text message providers found beside melbedor.exe.
''' melbedor sms &lt;provider&gt; &lt;number&gt; [&lt;text&gt;]: sends the text through the provider's DLL beside
''' melbedor.exe, or asks for it in the message dialog when no text is given. Login, password, gateway path
''' and sender number are the main application's provider settings, here SMS_LOGIN, SMS_PASSWORD,
''' SMS_EXECPATH and SMS_FROM.
''' </summary>
Module SmsCommand

    Function Run(ByVal args() As String) As Integer
        Dim dir As New IO.DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        If args.Length < 2 Then
            For Each provider As rentelin.melbedor.sms.SMSProvider In New rentelin.melbedor.sms.Settings().GetProviders(dir)
                Console.WriteLine(provider.Name & vbTab & provider.ProviderDllName & vbTab & provider.MaxSize & vbTab & provider.Description)
            Next
            Return 0
        End If
        Dim setting = Function(name As String) If(Environment.GetEnvironmentVariable(name), "")
        Dim sms As New rentelin.melbedor.sms.Application(New IO.FileInfo(IO.Path.Combine(dir.FullName, "rentelin.melbedor.sms." & args(0) & ".dll")), args(0),
                                                       setting("SMS_LOGIN"), setting("SMS_PASSWORD"), setting("SMS_EXECPATH"), setting("SMS_FROM"))
        If args.Length > 2 Then
            sms.SendMessage(args(1), args(2))
        Else
            sms.SendMessage(args(1))
        End If
        Return 0
    End Function

End Module
