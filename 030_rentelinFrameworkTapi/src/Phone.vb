' Wraps telephony for dialing and incoming-call popups over one of two back ends, chosen once in
' the constructor: a MyTapi wrapper when the OS major version exceeds 4 and blnNoMSTapiDll is
' false, otherwise a Tapi2Lib CTapi line. Callbacks from either back end are re-raised as Phone's
' own events, so subscribers see the same events on both paths. An incoming number is shortened by
' IncomingNumber, raised as IncomingCall, then shown in a taskbar popup whose text comes from the
' IIncomingCallHandler; clicking it passes the number back to the handler's Process. Outgoing
' numbers go through CleanNumber and then NumberToDial before dialing. Settings holds the
' configuration both paths read, and every branching method relies on blnOS5 being fixed before
' Init runs.
Imports System.Runtime.InteropServices
Imports Tapi2Lib
Imports System.Runtime.Remoting.Messaging
Imports rentelin.Framework.Windows.Forms
Imports Microsoft.Windows.Tapi3.Interop
Imports System.Timers

Public Class Phone
    Implements IDisposable

#Region "Public Declarations"

    ''' <summary>
    ''' Lets RaiseIncomingCallEvent run ShowTaskBarPopup through TaskBarNotifier.Invoke.
    ''' </summary>
    Private Delegate Sub HandleTaskBarPopup(ByVal strNumber As String)
    ''' <summary>
    ''' True selects the oTapiCom path, false the Tapi/Line/CallPointer path; Init, Dial, HangUp,
    ''' SetProvider, Providers and Dispose all branch on it.
    ''' </summary>
    Public blnOS5 As Boolean = False

    Public Delegate Sub IdleEventHandler()
    Public Event Idle As IdleEventHandler

    Public Delegate Sub IncomingCallEventHandler(ByVal number As String)
    Public Event IncomingCall As IncomingCallEventHandler

    Public Delegate Sub DialToneEventHandler()
    Public Event DialTone As DialToneEventHandler

    Public Delegate Sub LineIsBusyEventHandler()
    Public Event LineIsBusy As LineIsBusyEventHandler

    Public Delegate Sub RingingEventHandler()
    Public Event Ringing As RingingEventHandler

    Public Delegate Sub ConnectedEventHandler()
    Public Event Connected As ConnectedEventHandler

    Public Delegate Sub PhoneHungUpEventHandler()
    Public Event PhoneHungUp As PhoneHungUpEventHandler

    Public Delegate Sub PhoneEventEventHandler(ByVal Description As String)
    Public Event PhoneEvent As PhoneEventEventHandler

    Public Settings As Settings

    ''' <summary>
    ''' Legacy back end, created once by Init and then reused; its PhoneEvent callbacks arrive in
    ''' Tapi_PhoneEvent.
    ''' </summary>
    Private WithEvents Tapi As CTapi

    ''' <summary>
    ''' Line picked by SetProvider on the legacy path and passed to Tapi.DialNumber.
    ''' </summary>
    Private Line As CLine
    ''' <summary>
    ''' IntPtr.Zero means no known call; HangUp and the CS_DISCONNECTED state reset it to zero.
    ''' </summary>
    Private CallPointer As IntPtr = IntPtr.Zero
    Private WithEvents TaskBarNotifier As TaskBarNotifier

    Private Form1 As Form1
    Public IncomingCallHandler As IIncomingCallHandler

#End Region

#Region "Properties"

    Public Property blnDebugMode() As Boolean
        Get
            Return Me.Settings.blnDebugMode
        End Get
        Set(ByVal value As Boolean)
            Me.Settings.blnDebugMode = value
        End Set
    End Property

#End Region

#Region "Constructor and XP/W2k methods"


    ''' <summary>
    ''' Order matters: Settings must exist before anything calls WriteLog, which reads
    ''' Settings.blnDebugMode, and blnOS5 must be settled before Init, which branches on it.
    ''' </summary>
    Public Sub New(ByVal incomingCallHandler As IIncomingCallHandler, ByVal intDeviceId As Integer, ByVal strProvider As String, ByVal strPrefix As String, ByVal intdigitsInExtension As Integer, ByVal intdigitsToTruncate As Integer, ByVal strInternationalDialPrefix As String, ByVal blnNoMSTapiDll As Boolean, ByVal strMyCountryDialPrefix As String, Optional ByVal blnUnvisible As Boolean = False, Optional ByVal blnDebugMode As Boolean = False, Optional ByVal blnAutoActivity As Boolean = False, Optional ByVal blnEnabledModuleActivity As Boolean = False)

        Me.Settings = New Settings(intDeviceId, strProvider, strPrefix, intdigitsInExtension, intdigitsToTruncate, strInternationalDialPrefix, blnNoMSTapiDll, blnDebugMode, blnAutoActivity, blnEnabledModuleActivity)

        Me.IncomingCallHandler = incomingCallHandler
        Me.pstrMyCountryDialPrefix = strMyCountryDialPrefix

        ' Gives the handler a back-reference so it can call into this Phone.
        Me.IncomingCallHandler.Phone = Me

        Me.Form1 = New Form1(Me, blnUnvisible)
        ' For example, an OS version of 5.1 gives True and 4.0 gives False.
        Me.blnOS5 = System.Environment.OSVersion.Version.Major > 4
        ' The flag forces the legacy path whatever the OS version is.
        If blnNoMSTapiDll = True Then
            Me.blnOS5 = False
        End If

        Init()
        InitialiseTaskBarNotifier()

        Me.pblnUnvisible = blnUnvisible
        If blnDebugMode = True Then
            WriteLog("---> Start Load Settings <---")
            WriteLog("NoMSTapiDll: " & Me.Settings.blnNoMSTapiDll.ToString)
            WriteLog("DeviceId: " & Me.Settings.DeviceId)
            WriteLog("DigitsInExtension: " & Me.Settings.DigitsInExtension)
            WriteLog("DigitsToTruncate: " & Me.Settings.DigitsToTruncate)
            WriteLog("InternationalDialPrefix: " & Me.Settings.InternationalDialPrefix)
            WriteLog("Prefix: " & Me.Settings.Prefix)
            WriteLog("Provider: " & Me.Settings.Provider)
            WriteLog("MyCountryDialPrefix: " & strMyCountryDialPrefix)
            WriteLog("OS5: " & Me.blnOS5.ToString)
            WriteLog("---> End Load Settings <---")
        End If

    End Sub
    ''' <summary>
    ''' On the COM path each call shuts down and replaces any existing MyTapi, so every Dial starts
    ''' with a fresh wrapper. On the legacy path the first call creates CTapi and picks the line,
    ''' and later calls return at once. Exceptions are only logged, which leaves the back end unset.
    ''' </summary>
    Private Sub Init()
        WriteLog("init provider: " & Me.Settings.Provider)
        Try
            If Me.blnOS5 = True Then
                If Not Me.oTapiCom Is Nothing Then
                    Me.oTapiCom.ShutDown()
                    Me.oTapiCom = Nothing
                    ' Forces a collection so the discarded wrapper is reclaimed before its
                    ' replacement is created.
                    GC.Collect()
                End If

                Me.oTapiCom = New MyTapi(Me.Settings.Provider)
            Else
                If Not Tapi Is Nothing Then Exit Sub
                Tapi = New CTapi("Rentelin.Framework.Tapi", 131072, IntPtr.Zero, CTapi.VBLineInitializeExOptions.LINEINITIALIZEEXOPTION_USEHIDDENWINDOW)
                SetProvider(Me.Settings.DeviceId, Me.Settings.Provider)
            End If
        Catch ex As Exception
            WriteLog(ex.Message)
            WriteLog(ex.StackTrace)
        End Try
        WriteLog("/init")
    End Sub
    ''' <summary>
    ''' Replaces the handler and rebuilds the popup without touching the telephony back end.
    ''' </summary>
    Public Sub InitializeTapi(ByVal incomingCallHandler As IIncomingCallHandler)

        Me.IncomingCallHandler = incomingCallHandler
        Me.IncomingCallHandler.Phone = Me
        InitialiseTaskBarNotifier()

    End Sub
    ''' <summary>
    ''' Disposes any previous notifier before building a new one, so repeated calls don't accumulate
    ''' windows. The bitmaps are loaded as resources scoped to Phone's type, and the rectangles
    ''' place the title and text inside the background image.
    ''' </summary>
    Private Sub InitialiseTaskBarNotifier()

        If Not TaskBarNotifier Is Nothing Then
            TaskBarNotifier.Dispose()
        End If
        TaskBarNotifier = New TaskBarNotifier
        TaskBarNotifier.SetBackgroundBitmap(New Bitmap(GetType(Phone), "melbedor.bmp"), Color.FromArgb(255, 0, 255))
        TaskBarNotifier.SetCloseBitmap(New Bitmap(GetType(Phone), "close.bmp"), Color.FromArgb(255, 0, 255), New Point(127, 8))
        TaskBarNotifier.TitleRectangle = New Rectangle(40, 9, 70, 25)
        TaskBarNotifier.TextRectangle = New Rectangle(8, 41, 133, 68)

    End Sub

#End Region

#Region "Init"

    ''' <summary>
    ''' On the COM path DeviceId is ignored and the provider name is stored in Settings and
    ''' forwarded. On the legacy path the line is looked up by device id and provider with both
    ''' monitor and owner privileges.
    ''' </summary>
    Public Sub SetProvider(ByVal DeviceId As Integer, ByVal provider As String)

        If Me.blnOS5 = True Then
            Me.Settings.Provider = provider
            Me.oTapiCom.SetProvider(provider)
        Else
            Line = Tapi.GetLineByFilter(DeviceId, provider, True, CTapi.VBLineCallPrivilege.LINECALLPRIVILEGE_MONITOR Or CTapi.VBLineCallPrivilege.LINECALLPRIVILEGE_OWNER)
        End If

    End Sub

#End Region

#Region "Outgoing Calls"

    ''' <summary>
    ''' Failure is shown by the same message box for an exception on either path and for a negative
    ''' DialNumber result on the legacy path. The COM path leaves the result at 0, so only an
    ''' exception there triggers the message.
    ''' </summary>
    Public Sub Dial(ByVal number As String)

        Dim intRueckgabeWert As Integer

        Init()

        WriteLog("---> Dial <---")
        WriteLog("Number: " & number)
        Try

            If Me.blnOS5 = True Then
                If Me.CallPointer.Equals(IntPtr.Zero) = False Then
                    Me.HangUp()
                End If

                Me.oTapiCom.CallNumber(NumberToDial(CleanNumber(number)))
            Else
                intRueckgabeWert = Tapi.DialNumber(Line, NumberToDial(CleanNumber(number)), CallPointer)
            End If

        Catch ex As Exception
            CouldNotDial()
            WriteLog("!!!CouldNotDial!!!")
            WriteLog(ex.Message)
            WriteLog(ex.StackTrace)
        End Try

        If intRueckgabeWert < 0 Then CouldNotDial()

    End Sub
    ''' <summary>
    ''' Modal German message saying the number could not be dialed and that the provider settings
    ''' should be checked.
    ''' </summary>
    Private Sub CouldNotDial()
        Dim strMsg = "Wählen"

        MessageBox.Show(String.Format("Die Nummer konnte nicht gewählt werden.{0}Bitte überprüfen Sie die Provider Einstellungen.", Environment.NewLine), strMsg, MessageBoxButtons.OK)
    End Sub
    ''' <summary>
    ''' pstrMyCountryDialPrefix must not be Nothing, because its Length is read. With a country
    ''' prefix of "+49" and InternationalDialPrefix "00", "+49 (0)30 1234-56" loses "+49", keeps its
    ''' "(0)" without an added "0", and after stripping becomes "030123456". "+491234" becomes
    ''' "01234". "+33 1 23" becomes "0033 1 23" and then "0033123".
    ''' </summary>
    Private Function CleanNumber(ByVal strNumber As String) As String

        If Me.pstrMyCountryDialPrefix.Length > 0 AndAlso strNumber.IndexOf(Me.pstrMyCountryDialPrefix) > -1 Then
            strNumber = strNumber.Replace(Me.pstrMyCountryDialPrefix, "")
            If strNumber.Trim.StartsWith("(0)") = False Then
                strNumber = "0" & strNumber
            End If
        End If

        ' A remaining "+" marks a foreign number, so the "(0)" trunk marker is dropped and "+"
        ' becomes the international dial prefix.
        If strNumber.IndexOf("+") > -1 Then
            strNumber = strNumber.Replace("(0)", "")
            strNumber = strNumber.Replace("+", Me.Settings.InternationalDialPrefix)
        End If

        Return strNumber.Replace(" ", "").Replace("-", "").Replace("/", "").Replace("(", "").Replace(")", "").Replace("[", "").Replace("]", "")

    End Function
    ''' <summary>
    ''' Adds the outside-line Prefix only to numbers longer than an extension. With
    ''' DigitsInExtension 3 and Prefix "0", "123" stays as it is and "030123456" becomes
    ''' "0030123456".
    ''' </summary>
    Private Function NumberToDial(ByVal number As String) As String

        If number.Length > Me.Settings.DigitsInExtension Then
            Return Me.Settings.Prefix & number
        Else
            Return number
        End If

    End Function

#End Region

#Region "Incoming calls"

    ''' <summary>
    ''' Only the COM back end can answer; on the legacy path oTapiCom is Nothing, so this does
    ''' nothing.
    ''' </summary>
    Public Sub Answer()

        If Me.oTapiCom Is Nothing = True Then Exit Sub

        Me.oTapiCom.Answer()

    End Sub
    ''' <summary>
    ''' On the legacy path a zero CallPointer means there is nothing to hang up.
    ''' </summary>
    Public Sub HangUp()
        If Me.blnOS5 = True Then
            Me.oTapiCom.HangUp()
        Else
            If CallPointer.Equals(IntPtr.Zero) Then Exit Sub
            Tapi.HangUp(CallPointer)
            CallPointer = IntPtr.Zero
        End If
    End Sub
    ''' <summary>
    ''' Runs the full incoming pipeline without telephony, including the blnNotActive check, the
    ''' truncation and the popup.
    ''' </summary>
    Public Sub SimultateIncomingCall(ByVal number As String)
        RaiseIncomingCallEvent(number)
    End Sub
    ''' <summary>
    ''' PhoneEvent is raised first for every state with the state's name; only this legacy path
    ''' raises it. States not listed raise nothing further.
    ''' </summary>
    Private Sub Tapi_PhoneEvent(ByVal sender As Object, ByVal e As CTapi.PhoneEventArgs) Handles Tapi.PhoneEvent

        Dim strNumber As String

        RaiseEvent PhoneEvent(e.State.ToString)

        Select Case e.State
            Case CTapi.VBLineCallState.CS_DISCONNECTED
                CallPointer = IntPtr.Zero
                RaiseEvent PhoneHungUp()
            Case CTapi.VBLineCallState.CS_BUSY
                RaiseEvent LineIsBusy()
            Case CTapi.VBLineCallState.CS_OFFERING
                strNumber = e.Call.CallerID
                ' A missing caller id still raises IncomingCall, with an empty number.
                If strNumber Is Nothing Then strNumber = ""
                RaiseIncomingCallEvent(strNumber)
            Case CTapi.VBLineCallState.CS_DIALTONE
                RaiseEvent DialTone()
            Case CTapi.VBLineCallState.CS_RINGBACK
                RaiseEvent Ringing()
            Case CTapi.VBLineCallState.CS_CONNECTED
                RaiseEvent Connected()
            Case CTapi.VBLineCallState.CS_IDLE
                RaiseEvent Idle()
        End Select

    End Sub
    ''' <summary>
    ''' While blnNotActive is set, incoming calls produce no log, no event and no popup. The number
    ''' is passed ByVal, so handlers cannot alter what the popup shows. The popup is invoked through
    ''' TaskBarNotifier so it runs on the thread that owns that control.
    ''' </summary>
    Private Sub RaiseIncomingCallEvent(ByVal number As String)

        If Me.blnNotActive Then Exit Sub

        WriteLog("---> Incoming Call <---")
        WriteLog("Number: " & number)

        Dim strNumber As String = IncomingNumber(number)

        WriteLog("PNumber: " & strNumber)

        RaiseEvent IncomingCall(strNumber)

        WriteLog("PNumberAfterEvent: " & strNumber)

        TaskBarNotifier.Invoke(New HandleTaskBarPopup(AddressOf ShowTaskBarPopup), New Object() {strNumber})
    End Sub
    ''' <summary>
    ''' The number is passed as the popup identifier, and TaskBarNotifier_TextClick hands it back to
    ''' the handler.
    ''' </summary>
    Private Sub ShowTaskBarPopup(ByVal strNumber As String)
        If Me.pblnUnvisible = True Then Exit Sub

        TaskBarNotifier.Show("melbedor Tapi Utility", IncomingCallHandler.GetMessage(strNumber), 500, 5000, 500, strNumber)
    End Sub
    ''' <summary>
    ''' Returns Nothing when number or Settings is Nothing. Mid is 1-based, so with
    ''' DigitsInExtension 3 and DigitsToTruncate 1, "0301234" becomes "301234", while "12" is
    ''' returned unchanged.
    ''' </summary>
    Public Function IncomingNumber(ByVal number As String) As String

        If number Is Nothing Then Exit Function
        If Me.Settings Is Nothing Then Exit Function

        If number.Length > Me.Settings.DigitsInExtension AndAlso number.Length > Me.Settings.DigitsToTruncate Then
            Return Mid(number, Me.Settings.DigitsToTruncate + 1)
        Else
            Return number
        End If

    End Function

#End Region

#Region "Disposing"

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Runs the same cleanup whatever the value of disposing. It releases whichever back end blnOS5
    ''' selected, then the form and the notifier.
    ''' </summary>
    Public Sub Dispose(ByVal disposing As Boolean)
        If Me.blnOS5 Then
            If Not Me.oTapiCom Is Nothing Then Me.oTapiCom.ShutDown()
        Else
            If Not Me.Tapi Is Nothing Then Me.Tapi.Dispose()
        End If

        If Not Me.Form1 Is Nothing Then
            Me.Form1.Dispose()
        End If

        If Not Me.TaskBarNotifier Is Nothing Then
            Me.TaskBarNotifier.Dispose()
        End If

    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Returns "name (address)" entries on the COM path and "provider info (device id)" entries on
    ''' the legacy path, or an empty array when there are none. The array grows by one element per
    ''' entry.
    ''' </summary>
    Public ReadOnly Property Providers() As String()
        Get
            Dim strArray(-1) As String
            Dim strName As String
            Dim oITAddress As ITAddress
            Dim n As Integer

            If blnOS5 = True Then
                ' GetProviders is indexed from 1 and is called again on each pass.
                For n = 1 To Me.oTapiCom.GetProviders.Count
                    ReDim Preserve strArray(n - 1)
                    oITAddress = Me.oTapiCom.GetProviders(n)
                    strName = oITAddress.AddressName & " (" & oITAddress.DialableAddress & ")"
                    strArray(n - 1) = strName
                Next
            Else
                Dim ProvidersInfo As String
                ' This loop variable is a local that shadows the Line field, so listing providers
                ' leaves the selected line unchanged.
                For Each Line As CLine In Tapi.GetVoiceLines
                    ReDim Preserve strArray(n)
                    ProvidersInfo = Line.ProviderInfo.ToString & " (" & Line.DeviceID.ToString & ")"
                    strArray(n) = ProvidersInfo
                    n += 1
                Next Line
            End If

            Return strArray
        End Get
    End Property

#End Region

#Region "Notifier"

    ''' <summary>
    ''' Identifier is the caller number that ShowTaskBarPopup passed to Show.
    ''' </summary>
    Private Sub TaskBarNotifier_TextClick(ByVal sender As Object, ByVal e As TaskBarNotifierEventArgs) Handles TaskBarNotifier.TextClick

        IncomingCallHandler.Process(e.Identifier)

    End Sub

#End Region

#Region "events"

    ''' <summary>
    ''' Public switch read only by RaiseIncomingCallEvent to mute incoming-call handling.
    ''' </summary>
    Public blnNotActive As Boolean = False

    ''' <summary>
    ''' COM back end, present only when blnOS5 is True; the handlers below log each of its callbacks
    ''' and re-raise it as the matching Phone event.
    ''' </summary>
    Private WithEvents oTapiCom As MyTapi

    Private Sub oTapiCom_IncomingPhoneCall(ByVal strNumber As String) Handles oTapiCom.IncomingPhoneCall

        WriteLog("IncomingPhoneCall")

        RaiseIncomingCallEvent(strNumber)

    End Sub

    Private Sub oTapiCom_Connected() Handles oTapiCom.Connected

        WriteLog("Connected")

        RaiseEvent Connected()

    End Sub

    Private Sub oTapiCom_PhoneHungUp() Handles oTapiCom.PhoneHungUp
        WriteLog("PhoneHungUp")

        RaiseEvent PhoneHungUp()

    End Sub

    Private Sub oTapiCom_DialTone() Handles oTapiCom.DialTone

        WriteLog("DialTone")

        RaiseEvent DialTone()

    End Sub

    Private Sub oTapiCom_Idle() Handles oTapiCom.Idle
        WriteLog("Idle")

        RaiseEvent Idle()

    End Sub

    Private Sub oTapiCom_LineIsBusy() Handles oTapiCom.LineIsBusy
        WriteLog("LineIsBusy")

        RaiseEvent LineIsBusy()

    End Sub

    Private Sub oTapiCom_Ringing() Handles oTapiCom.Ringing

        WriteLog("Ringing")

        RaiseEvent Ringing()

    End Sub

#End Region

#Region "Logging"

    ''' <summary>
    ''' Set once by the constructor and read by CleanNumber; pblnUnvisible suppresses the popup in
    ''' ShowTaskBarPopup.
    ''' </summary>
    Private pstrMyCountryDialPrefix As String
    Private pblnUnvisible As Boolean = False

    ''' <summary>
    ''' Does nothing unless debug mode is on. Otherwise it creates the temp-folder directory if
    ''' needed, then opens, appends a timestamped line to and closes Tapi.log on every call.
    ''' </summary>
    Public Sub WriteLog(ByVal strLine As String)
        If Not Me.Settings.blnDebugMode Then Exit Sub

        If Not System.IO.Directory.Exists(System.IO.Path.GetTempPath & "\melbedor4Debug") Then
            System.IO.Directory.CreateDirectory(System.IO.Path.GetTempPath & "\melbedor4Debug")
        End If

        Dim writer As New IO.StreamWriter(System.IO.Path.GetTempPath & "\melbedor4Debug\Tapi.log", True)
        writer.WriteLine(Now.ToString & vbTab & strLine)
        writer.Close()

    End Sub

#End Region


End Class

''' <summary>
''' Plain configuration holder shared by both back ends; the parameterless constructor leaves every
''' field at its default.
''' </summary>
Public Class Settings
    Public DeviceId As Integer
    Public Provider As String
    Public Prefix As String
    Public DigitsInExtension As Integer
    Public DigitsToTruncate As Integer
    Public InternationalDialPrefix As String
    Public blnNoMSTapiDll As Boolean
    Public blnDebugMode As Boolean
    Public blnEnabledModuleActivity As Boolean
    Public blnAutoActivity As Boolean

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The three trailing flags default to False when omitted.
    ''' </summary>
    Public Sub New(ByVal DeviceId As Integer, ByVal provider As String, ByVal prefix As String, ByVal digitsInExtension As Integer, ByVal digitsToTruncate As Integer, ByVal strInternationalPrefix As String, ByVal noMSTapiDll As Boolean, Optional ByVal blnDebugMode As Boolean = False, Optional ByVal blnAutoActivity As Boolean = False, Optional ByVal blnEnabledModuleActivity As Boolean = False)
        Me.Provider = provider
        Me.Prefix = prefix
        Me.DigitsInExtension = digitsInExtension
        Me.DigitsToTruncate = digitsToTruncate
        Me.DeviceId = DeviceId
        Me.InternationalDialPrefix = strInternationalPrefix
        Me.blnNoMSTapiDll = noMSTapiDll
        Me.blnDebugMode = blnDebugMode

        Me.blnAutoActivity = blnAutoActivity
        Me.blnEnabledModuleActivity = blnEnabledModuleActivity
    End Sub

End Class
