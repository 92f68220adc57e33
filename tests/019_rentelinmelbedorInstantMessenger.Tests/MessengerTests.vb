Imports MessengerAPI.MessengerClass
Imports MISTATUS = MessengerAPI.MISTATUS
Imports rentelin.melbedor.InstantMessenger
Imports Xunit

' The jobs of "melbedor messenger" (019) on the MessengerAPI stand-in, whose state all tests share:
' each test uses contacts of its own.
Public Class MessengerTests

    ' Console input that changes the messenger's state when the command waits for Enter.
    Private Class WhileWaiting
        Inherits IO.TextReader
        ''' <summary>
        ''' ReadLine runs the action and then returns Nothing, which means end of input. The
        ''' command's wait for Enter therefore returns as soon as the action has changed the
        ''' messenger's state.
        ''' </summary>
        Private ReadOnly _act As Action
        Public Sub New(ByVal act As Action)
            _act = act
        End Sub
        Public Overrides Function ReadLine() As String
            _act()
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' Both Console.Out and Console.In are swapped for the run and restored in Finally, even when
    ''' the command throws.
    ''' </summary>
    Private Shared Function RunMessenger(ByVal contact As String, ByVal whileWaiting As Action) As String
        Dim output As New IO.StringWriter()
        Dim previousOut = Console.Out, previousIn = Console.In
        Console.SetOut(output)
        Console.SetIn(New WhileWaiting(whileWaiting))
        Try
            melbedor.MessengerCommand.Run({contact})
        Finally
            Console.SetOut(previousOut)
            Console.SetIn(previousIn)
        End Try
        Return output.ToString()
    End Function

    <Fact>
    Public Sub Run_ShowsStateAndOpensMessage()
        SetStatus("anna@test", MISTATUS.MISTATUS_OUT_TO_LUNCH)

        ' An empty action: nothing changes while the command waits.
        Dim output = RunMessenger("anna@test", Sub() Return)

        Assert.StartsWith("anna@test: Lunch", output)
        Assert.Contains("anna@test", MessagesOpened)
    End Sub

    <Fact>
    Public Sub Run_UnknownContact_NoContactAndNoMessage()
        Dim output = RunMessenger("nobody@test", Sub() Return)

        Assert.StartsWith("nobody@test: NoContact", output)
        Assert.DoesNotContain("nobody@test", MessagesOpened)
    End Sub

    <Fact>
    Public Sub Run_ReportsSignInStateChangeOfItsContactAndSignOut()
        SetStatus("carl@test", MISTATUS.MISTATUS_ONLINE)
        SetStatus("dora@test", MISTATUS.MISTATUS_ONLINE)

        ' Only carl is watched: dora's change must not be reported, while sign-in, carl's change
        ' and sign-out are reported in that order.
        Dim output = RunMessenger("carl@test", Sub()
                                                   SignIn("me@test")
                                                   SetStatus("dora@test", MISTATUS.MISTATUS_BUSY)
                                                   SetStatus("carl@test", MISTATUS.MISTATUS_BE_RIGHT_BACK)
                                                   SignOut()
                                               End Sub)

        ' The carriage returns are stripped so the comparison does not depend on the platform's
        ' line ending.
        Assert.EndsWith("signed in" & vbLf & "carl@test: BeRightBack" & vbLf & "signed out" & vbLf, output.Replace(vbCr, ""))
    End Sub

    <Fact>
    Public Sub NamedContact_StateAndMessage_LeaveActiveContact()
        SetStatus("emil@test", MISTATUS.MISTATUS_INVISIBLE)
        SetStatus("fred@test", MISTATUS.MISTATUS_ON_THE_PHONE)
        ' The messenger is created with emil as its active contact.
        Dim im = New Application(Application.MessengerProvider.WindowsMessengerAPI1, "emil@test").ActiveMessenger

        ' GetOnlineState with a name queries that contact. Without one it queries emil, whose
        ' invisible state is reported as NoContact.
        Assert.Equal(Messenger.ContactOnlineState.OnPhone, im.GetOnlineState("fred@test"))
        Assert.Equal(Messenger.ContactOnlineState.NoContact, im.GetOnlineState())
        ' Sending to a named contact leaves Contact unchanged. The unknown name opens nothing and
        ' throws nothing.
        im.SendMessage("fred@test")
        im.SendMessage("nobody@test")

        Assert.Contains("fred@test", MessagesOpened)
        Assert.Equal("emil@test", im.Contact)
    End Sub

    <Fact>
    Public Sub ContactChangedToUnknown_SendsToNobody()
        SetStatus("gina@test", MISTATUS.MISTATUS_ONLINE)
        Dim im = New Application(Application.MessengerProvider.WindowsMessengerAPI1, "gina@test").ActiveMessenger

        ' Switching to an unknown contact makes the next send go to nobody: no message for gina is
        ' opened.
        im.Contact = "nobody@test"
        im.SendMessage()

        Assert.Equal(Messenger.ContactOnlineState.NoContact, im.GetOnlineState())
        Assert.DoesNotContain("gina@test", MessagesOpened)
    End Sub

End Class
