''' <summary>
''' melbedor messenger &lt;contact&gt;: shows the contact's online state and the sign-in, opens an instant message
''' to the contact, then reports StateChange, SignIn and SignOut until Enter or the end of input.
''' </summary>
Module MessengerCommand

    Function Run(ByVal args() As String) As Integer
        Dim im As New rentelin.melbedor.InstantMessenger.Application(rentelin.melbedor.InstantMessenger.Application.MessengerProvider.WindowsMessengerAPI1, If(args.Length > 0, args(0), ""))
        Dim messenger As rentelin.melbedor.InstantMessenger.Messenger = im.ActiveMessenger
        AddHandler messenger.StateChange, Sub(state) Console.WriteLine(messenger.Contact & ": " & state.ToString())
        AddHandler messenger.SignIn, Sub() Console.WriteLine("signed in")
        AddHandler messenger.SignOut, Sub() Console.WriteLine("signed out")
        Console.WriteLine(messenger.Contact & ": " & messenger.GetOnlineState().ToString() & If(messenger.IsSignIn, ", signed in", ", signed out"))
        messenger.SendMessage()
        Console.ReadLine()
        Return 0
    End Function

End Module
