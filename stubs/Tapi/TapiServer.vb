' Stand-in for the TAPI 3 COM server (the TAPI class of tapi3.dll), which Linux lacks. Reached through
' stubs/ComShim: `New TAPI` makes this class. It simulates one line, the address "Sim Line" with the
' dialable address "100". A created call's Connect records the dialled number (Dialled, and a line on
' the console) and runs it through INPROGRESS and CONNECTED; an offered call rings in through Ring,
' or from the file named by the environment variable TAPI_STUB_RING (caller ids, one a line; read and
' removed every 300 ms). Events go to the Event handlers as far as EventFilter lets them; interface
' results go out through ComShim.ClassFactory.Wrap, as a COM server's would.
Imports System.IO

<ComVisible(True), Guid("21D6D48E-A88B-11D0-83DD-00AA003CCABD"), ClassInterface(ClassInterfaceType.None)>
Public Class TapiServer
    Implements ITTAPI, ITTAPIEventNotification_Event

    Public Event [Event] As ITTAPIEventNotification_EventEventHandler Implements ITTAPIEventNotification_Event.Event

    ''' <summary>The numbers dialled on the simulated line, oldest first.</summary>
    Public Shared ReadOnly Dialled As New List(Of String)

    Private Shared ReadOnly Servers As New List(Of TapiServer)
    Private Shared RingWatch As Threading.Timer

    Private ReadOnly m_Address As New SimAddress(Me)
    Private m_Registrations As New List(Of Integer)
    Private m_NextRegistration As Integer = 1
    Private m_Filter As Integer

    ''' <summary>Rings a call from callerId in on each initialized TAPI registered for call notifications.</summary>
    Public Shared Sub Ring(ByVal callerId As String)
        Dim all() As TapiServer
        SyncLock Servers
            all = Servers.ToArray()
        End SyncLock
        For Each server As TapiServer In all
            If server.m_Registrations.Count > 0 Then
                Dim offered As New SimCall(server, "", callerId, CALL_STATE.CS_OFFERING)
                ' Only the call notification is raised for an offered call; real TAPI 3 follows it
                ' with a TE_CALLSTATE event for CS_OFFERING, which this stub never sends, so a
                ' handler that waits for that state to answer never runs.
                server.Raise(TAPI_EVENT.TE_CALLNOTIFICATION, New CallNotification(offered), GetType(ITCallNotificationEvent))
            End If
        Next
    End Sub

    Private Shared Sub WatchRingFile(ByVal path As Object)
        If Not File.Exists(CStr(path)) Then Return
        Dim callerIds() As String = File.ReadAllLines(CStr(path))
        File.Delete(CStr(path))
        For Each callerId As String In callerIds
            Ring(callerId)
        Next
    End Sub

    Friend Sub Raise(ByVal kind As TAPI_EVENT, ByVal e As Object, ByVal itf As Type)
        If (m_Filter And kind) = 0 Then Return
        RaiseEvent [Event](kind, ComShim.ClassFactory.Wrap(e, itf))
    End Sub

    Private Sub Initialize() Implements ITTAPI.Initialize
        SyncLock Servers
            Servers.Add(Me)
            Dim path As String = Environment.GetEnvironmentVariable("TAPI_STUB_RING")
            If RingWatch Is Nothing AndAlso Not String.IsNullOrEmpty(path) Then RingWatch = New Threading.Timer(AddressOf WatchRingFile, path, 300, 300)
        End SyncLock
    End Sub

    Private Sub Shutdown() Implements ITTAPI.Shutdown
        SyncLock Servers
            Servers.Remove(Me)
        End SyncLock
        m_Registrations.Clear()
    End Sub

    Private ReadOnly Property Addresses() As Object Implements ITTAPI.Addresses
        Get
            Return ComShim.ClassFactory.Wrap(New SimCollection(ComShim.ClassFactory.Wrap(m_Address, GetType(ITAddress))), GetType(ITCollection))
        End Get
    End Property

    Private Function RegisterCallNotifications(ByVal pAddress As ITAddress, ByVal fMonitor As Boolean, ByVal fOwner As Boolean, ByVal lMediaTypes As Integer, ByVal lCallbackInstance As Integer) As Integer Implements ITTAPI.RegisterCallNotifications
        If Not (fMonitor OrElse fOwner) Then Throw New ArgumentException("Neither monitor nor owner.")
        m_Registrations.Add(m_NextRegistration)
        m_NextRegistration += 1
        Return m_Registrations(m_Registrations.Count - 1)
    End Function

    Private Sub UnregisterNotifications(ByVal lRegister As Integer) Implements ITTAPI.UnregisterNotifications
        If Not m_Registrations.Remove(lRegister) Then Throw New ArgumentException("Not registered.")
    End Sub

    Private Property EventFilter() As Integer Implements ITTAPI.EventFilter
        Get
            Return m_Filter
        End Get
        Set(ByVal value As Integer)
            m_Filter = value
        End Set
    End Property

End Class

<ComVisible(True), ClassInterface(ClassInterfaceType.None)>
Public Class SimCollection
    Implements ITCollection

    Private ReadOnly m_Items() As Object

    Public Sub New(ByVal ParamArray items() As Object)
        m_Items = items
    End Sub

    Private ReadOnly Property Count() As Integer Implements ITCollection.Count
        Get
            Return m_Items.Length
        End Get
    End Property

    ''' <summary>1-based, as TAPI collections are.</summary>
    Private ReadOnly Property Item(ByVal Index As Integer) As Object Implements ITCollection.Item
        Get
            If Index < 1 OrElse Index > m_Items.Length Then Throw New ArgumentException("Index")
            Return m_Items(Index - 1)
        End Get
    End Property

End Class

<ComVisible(True), ClassInterface(ClassInterfaceType.None)>
Public Class SimAddress
    Implements ITAddress

    Private ReadOnly m_Server As TapiServer

    Public Sub New(ByVal server As TapiServer)
        m_Server = server
    End Sub

    Private ReadOnly Property AddressName() As String Implements ITAddress.AddressName
        Get
            Return "Sim Line"
        End Get
    End Property

    Private ReadOnly Property DialableAddress() As String Implements ITAddress.DialableAddress
        Get
            Return "100"
        End Get
    End Property

    Private Function CreateCall(ByVal pDestAddress As String, ByVal lAddressType As Integer, ByVal lMediaTypes As Integer) As ITBasicCallControl Implements ITAddress.CreateCall
        Return CType(ComShim.ClassFactory.Wrap(New SimCall(m_Server, pDestAddress, "", CALL_STATE.CS_IDLE), GetType(ITBasicCallControl)), ITBasicCallControl)
    End Function

End Class

<ComVisible(True), ClassInterface(ClassInterfaceType.None)>
Public Class SimCall
    Implements ITBasicCallControl, ITCallInfo

    Private ReadOnly m_Server As TapiServer
    Private ReadOnly m_Number As String
    Private ReadOnly m_CallerId As String
    Private m_State As CALL_STATE

    Public Sub New(ByVal server As TapiServer, ByVal number As String, ByVal callerId As String, ByVal state As CALL_STATE)
        m_Server = server
        m_Number = number
        m_CallerId = callerId
        m_State = state
    End Sub

    Private Sub SetState(ByVal state As CALL_STATE)
        m_State = state
        m_Server.Raise(TAPI_EVENT.TE_CALLSTATE, New CallStateEvent(state), GetType(ITCallStateEvent))
    End Sub

    ''' <summary>
    ''' fSync is ignored and the call always connects. Both state events are raised on the calling
    ''' thread before Connect returns. In real TAPI 3, events arrive through the event callback
    ''' apart from the call, and CONNECTED comes only once the far end answers.
    ''' </summary>
    Private Sub Connect(ByVal fSync As Boolean) Implements ITBasicCallControl.Connect
        If m_State <> CALL_STATE.CS_IDLE Then Throw New InvalidOperationException("The call is not idle.")
        SyncLock TapiServer.Dialled
            TapiServer.Dialled.Add(m_Number)
        End SyncLock
        Console.WriteLine("TAPI 3 stand-in: dialling " & m_Number)
        SetState(CALL_STATE.CS_INPROGRESS)
        SetState(CALL_STATE.CS_CONNECTED)
    End Sub

    Private Sub Answer() Implements ITBasicCallControl.Answer
        If m_State <> CALL_STATE.CS_OFFERING Then Throw New InvalidOperationException("The call is not offered.")
        SetState(CALL_STATE.CS_CONNECTED)
    End Sub

    Private Sub Disconnect(ByVal code As DISCONNECT_CODE) Implements ITBasicCallControl.Disconnect
        If m_State = CALL_STATE.CS_DISCONNECTED OrElse m_State = CALL_STATE.CS_IDLE Then Throw New InvalidOperationException("No call to disconnect.")
        SetState(CALL_STATE.CS_DISCONNECTED)
        SetState(CALL_STATE.CS_IDLE)
    End Sub

    Private ReadOnly Property CallState() As CALL_STATE Implements ITCallInfo.CallState
        Get
            Return m_State
        End Get
    End Property

    Private ReadOnly Property CallInfoString(ByVal CallInfoStringType As CALLINFO_STRING) As String Implements ITCallInfo.CallInfoString
        Get
            Select Case CallInfoStringType
                Case CALLINFO_STRING.CIS_CALLERIDNUMBER : Return m_CallerId
                Case CALLINFO_STRING.CIS_CALLEDIDNUMBER : Return m_Number
                Case Else : Return ""
            End Select
        End Get
    End Property

End Class

<ComVisible(True), ClassInterface(ClassInterfaceType.None)>
Public Class CallNotification
    Implements ITCallNotificationEvent

    Private ReadOnly m_Call As SimCall

    Public Sub New(ByVal offered As SimCall)
        m_Call = offered
    End Sub

    Private ReadOnly Property [Call]() As ITCallInfo Implements ITCallNotificationEvent.Call
        Get
            Return CType(ComShim.ClassFactory.Wrap(m_Call, GetType(ITCallInfo)), ITCallInfo)
        End Get
    End Property

End Class

<ComVisible(True), ClassInterface(ClassInterfaceType.None)>
Public Class CallStateEvent
    Implements ITCallStateEvent

    Private ReadOnly m_State As CALL_STATE

    Public Sub New(ByVal state As CALL_STATE)
        m_State = state
    End Sub

    Private ReadOnly Property State() As CALL_STATE Implements ITCallStateEvent.State
        Get
            Return m_State
        End Get
    End Property

End Class
