Imports rentelin.Framework.Tapi

''' <summary>
''' melbedor phone LINE NUMBER [tapi2]: the main application's telephony. Opens the phone on LINE
''' ("name (dialable address)" on TAPI 3; "provider (device id)" on TAPI 2, chosen by tapi2) with
''' outside-line prefix 0, 3 extension digits, 1 digit to truncate, international prefix 00 and the
''' country prefix +49, shows Configure, dials NUMBER and waits for calls until standard input ends.
''' </summary>
Module PhoneCommand

    Function Run(ByVal args() As String) As Integer
        If args.Length < 2 Then
            Console.WriteLine("usage: melbedor phone LINE NUMBER [tapi2]")
            Return 1
        End If
        Dim tapi2 As Boolean = args.Length > 2 AndAlso args(2).ToLowerInvariant() = "tapi2"
        Dim provider As String = args(0)
        Dim deviceId As Integer = 0
        If tapi2 AndAlso provider.EndsWith(")") Then
            deviceId = CInt(provider.Substring(provider.LastIndexOf("(") + 1).TrimEnd(")"c))
            provider = provider.Substring(0, provider.LastIndexOf(" ("))
        End If
        Using phone As New Phone(New CallPrinter(), deviceId, provider, "0", 3, 1, "00", tapi2, "+49")
            Dim configure As New Configure(phone)
            configure.Show()
            phone.Dial(args(1))
            Dim ui As Threading.SynchronizationContext = Threading.SynchronizationContext.Current
            Dim stdin As New Threading.Thread(Sub()
                                                   While Console.ReadLine() IsNot Nothing
                                                   End While
                                                   ui.Post(Sub(state) Windows.Forms.Application.ExitThread(), Nothing)
                                               End Sub)
            stdin.IsBackground = True
            stdin.Start()
            Windows.Forms.Application.Run()
        End Using
        Return 0
    End Function

End Module

''' <summary>The least incoming call handler: it prints who is calling.</summary>
Class CallPrinter
    Implements IIncomingCallHandler

    Public Property Phone As Phone Implements IIncomingCallHandler.Phone

    Public Function GetMessage(ByVal number As String) As String Implements IIncomingCallHandler.GetMessage
        Console.WriteLine("call from " & number)
        Return "call from " & number
    End Function

    Public Sub Process(ByVal number As String) Implements IIncomingCallHandler.Process
    End Sub

    Public Sub ShowCallLog() Implements IIncomingCallHandler.ShowCallLog
    End Sub

End Class
