' The TAPI 3 type library (tapi3.dll) as the phone uses it: the TAPI coclass, its interfaces with the
' members that MyTapi and Phone call, and the enumerations. Call events come through the Event of
' ITTAPIEventNotification_Event.
Namespace Global.Microsoft.Windows.Tapi3.Interop

    ''' <summary>
    ''' Each member is a single bit, so several can be combined in ITTAPI.EventFilter; for example,
    ''' TE_CALLNOTIFICATION Or TE_CALLSTATE gives &amp;HC.
    ''' </summary>
    Public Enum TAPI_EVENT
        TE_TAPIOBJECT = &H1
        TE_ADDRESS = &H2
        TE_CALLNOTIFICATION = &H4
        TE_CALLSTATE = &H8
        TE_CALLMEDIA = &H10
    End Enum

    ''' <summary>
    ''' Members take implicit values from 0 in declaration order, so CS_IDLE is 0 and CS_OFFERING is
    ''' 4. Values coming from COM are matched by number, so reordering the members would change
    ''' their meaning.
    ''' </summary>
    Public Enum CALL_STATE
        CS_IDLE
        CS_INPROGRESS
        CS_CONNECTED
        CS_DISCONNECTED
        CS_OFFERING
        CS_HOLD
        CS_QUEUED
    End Enum

    ''' <summary>
    ''' Implicit values run from 0 to 3 in declaration order; the number selects which string
    ''' ITCallInfo.CallInfoString returns.
    ''' </summary>
    Public Enum CALLINFO_STRING
        CIS_CALLERIDNAME
        CIS_CALLERIDNUMBER
        CIS_CALLEDIDNAME
        CIS_CALLEDIDNUMBER
    End Enum

    ''' <summary>
    ''' Implicit values run from 0 to 2 and are passed to ITBasicCallControl.Disconnect as a number.
    ''' </summary>
    Public Enum DISCONNECT_CODE
        DC_NORMAL
        DC_NOANSWER
        DC_REJECTED
    End Enum

    ''' <summary>
    ''' For an IUnknown interface, calls go through vtable slots in declaration order, so the
    ''' members must stay in the order the COM object expects.
    ''' </summary>
    <ComImport(), Guid("B1EFC382-9355-11D0-835C-00AA003CCABD"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
    Public Interface ITTAPI
        Sub Initialize()
        Sub Shutdown()
        ''' <summary>
        ''' Marshalled as a plain IUnknown object rather than a typed interface.
        ''' </summary>
        ReadOnly Property Addresses() As <MarshalAs(UnmanagedType.IUnknown)> Object
        Function RegisterCallNotifications(ByVal pAddress As ITAddress, ByVal fMonitor As Boolean, ByVal fOwner As Boolean, ByVal lMediaTypes As Integer, ByVal lCallbackInstance As Integer) As Integer
        Sub UnregisterNotifications(ByVal lRegister As Integer)
        Property EventFilter() As Integer
    End Interface

    ''' <summary>
    ''' The event kind arrives as a TAPI_EVENT value, and the event object arrives typed only as
    ''' Object.
    ''' </summary>
    Public Delegate Sub ITTAPIEventNotification_EventEventHandler(ByVal TapiEvent As TAPI_EVENT, ByVal pEvent As Object)

    <ComImport(), Guid("EDDB9426-3B91-11D1-8F30-00C04FB6809F"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
    Public Interface ITTAPIEventNotification_Event
        Event [Event] As ITTAPIEventNotification_EventEventHandler
    End Interface

    ''' <summary>
    ''' Because of CoClass, New TAPI() creates a TAPIClass COM object and returns it as this
    ''' interface. The interface joins the calls of ITTAPI with the event of
    ''' ITTAPIEventNotification_Event and shares the GUID of ITTAPI.
    ''' </summary>
    <ComImport(), Guid("B1EFC382-9355-11D0-835C-00AA003CCABD"), CoClass(GetType(TAPIClass))>
    Public Interface TAPI
        Inherits ITTAPI, ITTAPIEventNotification_Event
    End Interface

    ''' <summary>
    ''' Carries only the class GUID that COM uses to create the object; it has no members of its
    ''' own.
    ''' </summary>
    <ComImport(), Guid("21D6D48E-A88B-11D0-83DD-00AA003CCABD")>
    Public Class TAPIClass
    End Class

    <ComImport(), Guid("5EC5ACF2-9C02-11D0-8362-00AA003CCABD"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
    Public Interface ITCollection
        ReadOnly Property Count() As Integer
        ''' <summary>
        ''' As the default property it allows indexing as coll(i); each item comes back as IUnknown.
        ''' </summary>
        Default ReadOnly Property Item(ByVal Index As Integer) As <MarshalAs(UnmanagedType.IUnknown)> Object
    End Interface

    <ComImport(), Guid("B1EFC386-9355-11D0-835C-00AA003CCABD"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
    Public Interface ITAddress
        ReadOnly Property AddressName() As String
        ReadOnly Property DialableAddress() As String
        ''' <summary>
        ''' Returns the new call through its basic call control interface, ready for Connect.
        ''' </summary>
        Function CreateCall(ByVal pDestAddress As String, ByVal lAddressType As Integer, ByVal lMediaTypes As Integer) As ITBasicCallControl
    End Interface

    <ComImport(), Guid("B1EFC389-9355-11D0-835C-00AA003CCABD"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
    Public Interface ITBasicCallControl
        Sub Connect(ByVal fSync As Boolean)
        Sub Answer()
        Sub Disconnect(ByVal code As DISCONNECT_CODE)
    End Interface

    <ComImport(), Guid("350F85D1-1227-11D3-83D4-00C04FB6809F"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
    Public Interface ITCallInfo
        ReadOnly Property CallState() As CALL_STATE
        ''' <summary>
        ''' A parameterised property: the CALLINFO_STRING value selects which caller or called-party
        ''' detail is read.
        ''' </summary>
        ReadOnly Property CallInfoString(ByVal CallInfoStringType As CALLINFO_STRING) As String
    End Interface

    <ComImport(), Guid("895801DF-3DD6-11D1-8F30-00C04FB6809F"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
    Public Interface ITCallNotificationEvent
        ReadOnly Property [Call]() As ITCallInfo
    End Interface

    <ComImport(), Guid("62F47097-95C9-11D0-835D-00AA003CCABD"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
    Public Interface ITCallStateEvent
        ReadOnly Property State() As CALL_STATE
    End Interface

End Namespace
