' Adapts a Windows Messenger COM object to the Messenger interface. Each instance creates one
' MessengerClass, wired up with WithEvents. The contact name in strConact is resolved to a cached
' IMessengerContact, which the parameterless GetOnlineState and SendMessage use. Native MISTATUS
' values go through one private mapper into ContactOnlineState. The COM sign-in, sign-out and
' status callbacks are re-raised as the interface's events, with status changes raised only for
' the cached contact.
Imports System.ComponentModel.Design.ObjectSelectorEditor
Imports System.Data.OleDb
Imports System.Object
Imports Microsoft.Win32.Registry
Imports Microsoft.Win32
Imports System.Net.Mail

Public Class MessengerAPI1 : Implements Messenger

    Private strConact As String
    ''' <summary>
    ''' Cached result of resolving strConact. It stays Nothing when the name is empty or the lookup
    ''' threw, and the parameterless members treat that as no contact.
    ''' </summary>
    Dim oWinMesActiveContact As MessengerAPI.IMessengerContact

    Private WithEvents oWinMes As MessengerAPI.Messenger = New MessengerAPI.MessengerClass

    Public Event SignIn() Implements Messenger.SignIn
    Public Event SignOut() Implements Messenger.SignOut
    Public Sub New()
    End Sub
    Public Sub New(ByVal strConact As String)


        Me.strConact = strConact
        ' An empty name skips the COM lookup, so the cache remains Nothing.
        If strConact = "" Then Exit Sub
        Try
            oWinMesActiveContact = CType(oWinMes.GetContact(strConact, ""), MessengerAPI.IMessengerContact)
        Catch ex As Exception
            Exit Sub
        End Try
        ' No StateChange here: nobody can have subscribed yet, GetOnlineState gives the starting state.
    End Sub

    ''' <summary>
    ''' Translates a native status into the interface enum. Values that reach End Select without a
    ''' Return, such as MISTATUS_INVISIBLE, the connecting and synchronizing states and
    ''' MISTATUS_UNKNOWN, yield the enum default 0, which is NoContact.
    ''' </summary>
    Private Function GetWinMesOnlineState(ByVal State As MessengerAPI.MISTATUS) As Messenger.ContactOnlineState
        Select Case State
            Case MessengerAPI.MISTATUS.MISTATUS_AWAY
                Return Messenger.ContactOnlineState.Away
            Case MessengerAPI.MISTATUS.MISTATUS_BE_RIGHT_BACK
                Return Messenger.ContactOnlineState.BeRightBack
            Case MessengerAPI.MISTATUS.MISTATUS_BUSY
                Return Messenger.ContactOnlineState.Busy
            Case MessengerAPI.MISTATUS.MISTATUS_IDLE
                Return Messenger.ContactOnlineState.Idle
            Case MessengerAPI.MISTATUS.MISTATUS_INVISIBLE, MessengerAPI.MISTATUS.MISTATUS_LOCAL_CONNECTING_TO_SERVER, MessengerAPI.MISTATUS.MISTATUS_LOCAL_DISCONNECTING_FROM_SERVER, MessengerAPI.MISTATUS.MISTATUS_LOCAL_FINDING_SERVER, MessengerAPI.MISTATUS.MISTATUS_LOCAL_SYNCHRONIZING_WITH_SERVER
            Case MessengerAPI.MISTATUS.MISTATUS_OFFLINE
                Return Messenger.ContactOnlineState.Offline
            Case MessengerAPI.MISTATUS.MISTATUS_ON_THE_PHONE
                Return Messenger.ContactOnlineState.OnPhone
            Case MessengerAPI.MISTATUS.MISTATUS_ONLINE
                Return Messenger.ContactOnlineState.Online
            Case MessengerAPI.MISTATUS.MISTATUS_OUT_TO_LUNCH
                Return Messenger.ContactOnlineState.Lunch
            Case MessengerAPI.MISTATUS.MISTATUS_UNKNOWN
        End Select

    End Function

    Public Property Contact() As String Implements Messenger.Contact
        Get
            Return strConact
        End Get
        Set(ByVal Value As String)
            strConact = Value
            ' The cache is cleared before the lookup, so a failed or empty name drops the previous
            ' contact instead of keeping it, and GetOnlineState then reports NoContact.
            oWinMesActiveContact = Nothing
            If strConact = "" Then Exit Property
            Try
                oWinMesActiveContact = CType(oWinMes.GetContact(strConact, ""), MessengerAPI.IMessengerContact)
            Catch ex As Exception
            End Try
            ' Only a successful lookup raises StateChange, which pushes the new contact's current
            ' presence to subscribers; failures stay silent.
            If Not oWinMesActiveContact Is Nothing Then
                'Set Default State Value
                RaiseEvent StateChange(GetWinMesOnlineState(oWinMesActiveContact.Status))
            Else
            End If
        End Set
    End Property

    Public Function GetOnlineState() As Messenger.ContactOnlineState Implements Messenger.GetOnlineState
        If Not oWinMesActiveContact Is Nothing Then
            Return GetWinMesOnlineState(oWinMesActiveContact.Status)
        Else
            Return Messenger.ContactOnlineState.NoContact
        End If

    End Function
    ''' <summary>
    ''' Resolves the named contact afresh on every call without touching the cached one. Any
    ''' exception, such as one from an unknown name, maps to NoContact.
    ''' </summary>
    Public Function GetOnlineState(ByVal Contact As String) As Messenger.ContactOnlineState Implements Messenger.GetOnlineState
        Try
            Return GetWinMesOnlineState(CType(oWinMes.GetContact(Contact, ""), MessengerAPI.IMessengerContact).Status)
        Catch ex As Exception
            Return Messenger.ContactOnlineState.NoContact
        End Try
    End Function
    Public Sub SendMessage() Implements Messenger.SendMessage
        ' Does nothing when no contact is cached.
        If Not oWinMesActiveContact Is Nothing Then
            oWinMes.InstantMessage(oWinMesActiveContact)
        Else
        End If

    End Sub
    Public Sub SendMessage(ByVal Contact As String) Implements Messenger.SendMessage
        Try
            ' Errors from the lookup or from opening the message are swallowed, so an unresolvable
            ' name just sends nothing.
            oWinMes.InstantMessage(oWinMes.GetContact(Contact, ""))
        Catch ex As Exception
        End Try
    End Sub

    Public Event StateChange(ByVal State As Messenger.ContactOnlineState) Implements Messenger.StateChange
    ''' <summary>
    ''' Fires for every contact's status change. It is filtered down to the cached contact by
    ''' comparing sign-in names in lower case, so "ABC" and "abc" count as the same contact.
    ''' </summary>
    Private Sub oWinMes_OnContactStatusChange(ByVal pMContact As Object, ByVal mStatus As MessengerAPI.MISTATUS) Handles oWinMes.OnContactStatusChange

        If oWinMesActiveContact Is Nothing Then
            Exit Sub
        End If

        If oWinMesActiveContact.SigninName.ToLower() = pMContact.SigninName.tolower() Then
            RaiseEvent StateChange(GetWinMesOnlineState(mStatus))
        End If
    End Sub

    Public Property IsSignIn() As Boolean Implements Messenger.IsSignIn
        Get
            Try
                ' Reading MySigninName serves as a probe: if it throws, the user is taken to be
                ' not signed in, and the value itself is discarded.
                Dim strSigninName As String = oWinMes.MySigninName
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    Private Sub oWinMes_OnSignin(ByVal hr As Integer) Handles oWinMes.OnSignin
        RaiseEvent SignIn()
    End Sub

    Private Sub oWinMes_OnSignout() Handles oWinMes.OnSignout
        RaiseEvent SignOut()
    End Sub
End Class
