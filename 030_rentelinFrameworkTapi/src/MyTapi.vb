' Wraps TAPI 3 so a caller can pick a line address by name, place and answer calls, and receive
' call progress as .NET events. The constructor initializes TAPI, looks up the address and
' registers for call notifications. SetProvider repeats the lookup and registration for another
' address, and ShutDown unregisters before shutting TAPI down. CallNumber and each offered
' incoming call store their call in objCallControl, so HangUp and Answer act on whichever was set
' last.
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports Microsoft.Windows.Tapi3.Interop

Public Class MyTapi

#Region "local declarations"
    Private oTapi As Microsoft.Windows.Tapi3.Interop.TAPI

    ''' <summary>
    ''' Register assigns the same TAPI object here so that its Event is routed to
    ''' gobjTapiWithEvents_Event.
    ''' </summary>
    Private WithEvents gobjTapiWithEvents As Microsoft.Windows.Tapi3.Interop.TAPI
    Private oAddress As ITAddress

#End Region

#Region "events"
    Public Event IncomingPhoneCall(ByVal strPhoneNumber As String)
    Public Event PhoneHungUp()
    Public Event Connected()
    Public Event DialTone()
    Public Event LineIsBusy()
    Public Event Ringing()
    Public Event Idle()
#End Region

#Region "public functions"
    ''' <summary>
    ''' If no address matches strProvider, registration is skipped and CallNumber throws until
    ''' SetProvider finds one.
    ''' </summary>
    Public Sub New(ByVal strProvider As String)
        oTapi = New Microsoft.Windows.Tapi3.Interop.TAPI
        oTapi.Initialize()
        oAddress = GetAddress(strProvider)
        If oAddress Is Nothing Then Return
        Register()
    End Sub

    Private Sub Register()
        ' The filter limits delivered events to call notification, call state and media events, so
        ' no other kinds reach the handler.
        oTapi.EventFilter = TAPI_EVENT.TE_CALLNOTIFICATION Or TAPI_EVENT.TE_CALLSTATE Or TAPI_EVENT.TE_CALLMEDIA

        gobjTapiWithEvents = oTapi
        Try
            ' The returned ID is kept so that SetProvider and ShutDown can unregister. If
            ' registration throws, a message box is shown and the ID keeps its previous value of
            ' 0.
            intRegisterId = CInt(oTapi.RegisterCallNotifications(oAddress, False, True, 8, 1))
        Catch ex As Exception
            MessageBox.Show("Der ausgewählte Provider unterstützt die erforderliche Kommunikationsschnittstelle nicht.", "Tapi Provider", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Function GetAddress(ByVal strProvider As String) As ITAddress
        Dim oAddress As ITAddress = Nothing
        Dim i As Integer
        Dim blnFound As Boolean = False
        ' TAPI collections are 1-based. An address matches on its bare name or on "name
        ' (dialable)", so an address named Line1 with dialable 100 matches "Line1" or "Line1
        ' (100)".
        For i = 1 To CType(oTapi.Addresses, ITCollection).Count
            oAddress = CType(CType(oTapi.Addresses, ITCollection).Item(i), ITAddress)
            If oAddress.AddressName.Equals(strProvider) OrElse _
                (oAddress.AddressName + " (" + oAddress.DialableAddress + ")").Equals(strProvider) Then
                blnFound = True
                Exit For
            End If
        Next
        ' Without this check, oAddress would still hold the last address tried after an
        ' unsuccessful loop.
        If Not blnFound Then Return Nothing
        Return oAddress
    End Function

    Public Sub SetProvider(ByVal strProvider As String)
        Try
            ' Unregister errors are ignored so that switching to the new address still proceeds.
            If Not intRegisterId = 0 Then oTapi.UnregisterNotifications(intRegisterId)
        Catch
        End Try
        intRegisterId = 0
        oAddress = GetAddress(strProvider)
        Register()

    End Sub
    Public Function CallNumber(ByVal strPhoneNumber As String) As ITBasicCallControl
        If oAddress Is Nothing Then Throw New Exception("Address not set " + strPhoneNumber)
        ' The new call replaces any earlier one for HangUp and Answer. Connect(False) returns
        ' without waiting for the connection.
        objCallControl = oAddress.CreateCall(strPhoneNumber, 1, 8)
        objCallControl.Connect(False)
        Return objCallControl
    End Function

    Public Function GetProviders() As ITCollection
        Return CType(oTapi.Addresses, ITCollection)
    End Function

    Public Sub ShutDown()
        Try
            If Not intRegisterId = 0 Then oTapi.UnregisterNotifications(intRegisterId)
        Catch
        End Try
        oTapi.Shutdown()
    End Sub

    '// ##### Events #################################################
    Dim gobjReceivedCallInfo As ITCallInfo
    Private objCallControl As ITBasicCallControl
    Private intRegisterId As Integer = 0
    Private Sub gobjTapiWithEvents_Event(ByVal TapiEvent As Microsoft.Windows.Tapi3.Interop.TAPI_EVENT, ByVal pEvent As Object) Handles gobjTapiWithEvents.Event
        '// Event kommt herein...

        '// Vars
        If TapiEvent = TAPI_EVENT.TE_CALLNOTIFICATION Then
            Dim objCallNotificationEvent As ITCallNotificationEvent = CType(pEvent, ITCallNotificationEvent)
            gobjReceivedCallInfo = objCallNotificationEvent.Call
            ' Only offered calls are taken over. Reading the caller ID can throw, and then an
            ' empty number is passed to IncomingPhoneCall.
            If gobjReceivedCallInfo.CallState = CALL_STATE.CS_OFFERING Then
                objCallControl = CType(gobjReceivedCallInfo, ITBasicCallControl)
                Dim strNumber As String = ""
                Try
                    strNumber = (gobjReceivedCallInfo.CallInfoString(CALLINFO_STRING.CIS_CALLERIDNUMBER))
                Catch
                    strNumber = ""
                End Try
                RaiseEvent IncomingPhoneCall(strNumber)
                pEvent = Nothing
                GC.Collect()
            End If
        ElseIf TapiEvent = TAPI_EVENT.TE_CALLSTATE Then
            Dim objCallStateEvent As ITCallStateEvent = CType(pEvent, ITCallStateEvent)
            ' CS_INPROGRESS is reported as DialTone. Any other state raises no event.
            Select Case objCallStateEvent.State
                Case CALL_STATE.CS_CONNECTED
                    RaiseEvent Connected()
                Case CALL_STATE.CS_DISCONNECTED
                    RaiseEvent PhoneHungUp()
                Case CALL_STATE.CS_IDLE
                    RaiseEvent Idle()
                Case CALL_STATE.CS_INPROGRESS
                    RaiseEvent DialTone()
            End Select
        End If
    End Sub

#End Region

    ''' <summary>
    ''' This does nothing until a call has been stored by CallNumber or an incoming offer.
    ''' </summary>
    Public Sub HangUp()
        If objCallControl Is Nothing Then Return
        objCallControl.Disconnect(DISCONNECT_CODE.DC_NORMAL)
    End Sub

    Public Sub Answer()
        If objCallControl Is Nothing Then Return
        objCallControl.Answer()
    End Sub

End Class
