''' <summary>
''' Contract for a messenger backend: query or message the current or a named contact, report
''' presence as ContactOnlineState (NoContact when none resolves), and raise sign-in, sign-out and
''' state-change events.
''' </summary>
Public Interface Messenger

    Enum ContactOnlineState
        NoContact = 0
        Online = 1
        Offline = 2
        Lunch = 3
        Away = 4
        Idle = 5
        Busy = 6
        OnPhone = 7
        BeRightBack = 8
    End Enum

    Enum MessengerState
        Online = 0
        Offline = 1
    End Enum
    Event StateChange(ByVal State As ContactOnlineState)
    Event SignIn()
    Event SignOut()
    Property Contact() As String
    Sub SendMessage(ByVal Contact As String)
    Sub SendMessage()

    Function GetOnlineState() As ContactOnlineState
    Function GetOnlineState(ByVal Contact As String) As ContactOnlineState

    Property IsSignIn() As Boolean
End Interface
