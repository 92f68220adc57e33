Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports rentelin.Framework.Tapi
Imports rentelin.Framework.Windows.Forms
Imports TapiStandIn
Imports Xunit

Public Class PhoneTests

    ''' <summary>
    ''' Records each number that GetMessage receives, so a test can see what the phone handed to its
    ''' handler; Process and ShowCallLog do nothing.
    ''' </summary>
    Private Class Handler
        Implements IIncomingCallHandler
        Public Messages As New List(Of String)
        Public Property Phone As Phone Implements IIncomingCallHandler.Phone
        Public Function GetMessage(ByVal number As String) As String Implements IIncomingCallHandler.GetMessage
            Messages.Add(number)
            Return "call from " & number
        End Function
        Public Sub Process(ByVal number As String) Implements IIncomingCallHandler.Process
        End Sub
        Public Sub ShowCallLog() Implements IIncomingCallHandler.ShowCallLog
        End Sub
    End Class

    ''' <summary>
    ''' stub_ring and stub_dialled are entry points of Tapi32.dll used only by the TAPI 2 test: the
    ''' first rings the line with a caller id, and the second returns the last dialled string as an
    ''' ANSI pointer.
    ''' </summary>
    <DllImport("Tapi32.dll")>
    Private Shared Function stub_ring(ByVal callerId As String) As Integer
    End Function
    <DllImport("Tapi32.dll")>
    Private Shared Function stub_dialled() As IntPtr
    End Function

    ''' <summary>
    ''' Both line types use the same settings, and only the line name differs: with tapi2 True it
    ''' has no "(100)" suffix. The fixed values are what the dialled numbers below are traced
    ''' against.
    ''' </summary>
    Private Shared Function NewPhone(ByVal handler As Handler, ByVal tapi2 As Boolean) As Phone
        Return New Phone(handler, 0, If(tapi2, "Sim Line", "Sim Line (100)"), "0", 3, 1, "00", tapi2, "+49")
    End Function

    <Fact>
    Public Sub IncomingCallPopsUpAndReachesTheHandler()
        Dim handler As New Handler
        Using phone As Phone = NewPhone(handler, False)
            Dim numbers As New List(Of String)
            AddHandler phone.IncomingCall, Sub(n) numbers.Add(n)
            ' The caller id "00891234" is longer than an extension, so its first character is cut,
            ' and both the IncomingCall event and the handler get "0891234".
            TapiServer.Ring("00891234")
            Assert.Equal({"0891234"}, numbers)
            Assert.Equal({"0891234"}, handler.Messages)
            ' A TaskBarNotifier pop-up is visible while the phone lives and is gone once End Using
            ' disposes it.
            Assert.Contains(Application.OpenForms.OfType(Of TaskBarNotifier)(), Function(f) f.Visible)
        End Using
        Assert.Empty(Application.OpenForms.OfType(Of TaskBarNotifier)())
    End Sub

    <Fact>
    Public Sub DialSendsTheCleanedNumberAndExtensionsWithoutPrefix()
        Using phone As Phone = NewPhone(New Handler, False)
            Dim events As New List(Of String)
            AddHandler phone.DialTone, Sub() events.Add("DialTone")
            AddHandler phone.Connected, Sub() events.Add("Connected")
            ' The own country code +49 and the "(0)" are dropped and spaces and hyphens are
            ' removed, giving 0891234, which goes out behind a leading 0 as 00891234; DialTone and
            ' then Connected are raised in that order.
            phone.Dial("+49 (0)89 12-34")
            Assert.Equal("00891234", TapiServer.Dialled.Last())
            Assert.Equal({"DialTone", "Connected"}, events)
            ' A number no longer than an extension is dialled as it is, without the leading 0.
            phone.Dial("1-23")
            Assert.Equal("123", TapiServer.Dialled.Last())
        End Using
    End Sub

    <Fact>
    Public Sub AnswerAndHangUp()
        Using phone As Phone = NewPhone(New Handler, False)
            Dim events As New List(Of String)
            AddHandler phone.Connected, Sub() events.Add("Connected")
            AddHandler phone.PhoneHungUp, Sub() events.Add("PhoneHungUp")
            AddHandler phone.Idle, Sub() events.Add("Idle")
            ' Answering after an incoming ring raises Connected, and HangUp raises PhoneHungUp
            ' followed by Idle.
            TapiServer.Ring("00891234")
            phone.Answer()
            phone.HangUp()
            Assert.Equal({"Connected", "PhoneHungUp", "Idle"}, events)
        End Using
    End Sub

    <Fact>
    Public Sub Tapi2LineTakesAndPlacesCalls()
        Dim handler As New Handler
        Using phone As Phone = NewPhone(handler, True)
            ' On TAPI 2 the provider list shows the line with its device id in parentheses.
            Assert.Equal({"Sim Line (0)"}, phone.Providers)
            Dim states As New List(Of String)
            AddHandler phone.PhoneEvent, Sub(s) states.Add(s)
            ' Rings through the TAPI 2 entry point, and the handler again gets the number with its
            ' first character cut.
            stub_ring("00891234")
            Assert.Equal({"0891234"}, handler.Messages)
            ' A foreign number keeps its country code: "+44" becomes "0044" and the "(0)" is
            ' dropped, so with the leading 0 the line dials 00044207946.
            phone.Dial("+44 (0)20 7946")
            Assert.Equal("00044207946", Marshal.PtrToStringAnsi(stub_dialled()))
            phone.HangUp()
            ' PhoneEvent reports the call states of the incoming call and then the outgoing call
            ' in this order, ending with CS_IDLE after HangUp.
            Assert.Equal({"CS_OFFERING", "CS_DIALTONE", "CS_RINGBACK", "CS_CONNECTED", "CS_DISCONNECTED", "CS_IDLE"}, states)
        End Using
    End Sub

    <Fact>
    Public Sub IncomingNumberCutsOnlyNumbersLongerThanAnExtension()
        Using phone As Phone = NewPhone(New Handler, False)
            ' Numbers up to the length of an extension pass unchanged, and Nothing passes through
            ' as Nothing.
            Assert.Equal("123", phone.IncomingNumber("123"))
            Assert.Equal("0891234", phone.IncomingNumber("00891234"))
            Assert.Null(phone.IncomingNumber(Nothing))
        End Using
    End Sub

    <Fact>
    Public Sub ConfigureOnTapi2SplitsTheLineAndZeroesNonNumericDigits()
        Using phone As Phone = NewPhone(New Handler, True)
            Using configure As New Configure(phone)
                configure.Show()
                ' A non-numeric extension length is saved as 0, and OK splits the chosen provider
                ' "Sim Line (0)" into the provider name and device id 0.
                configure.txtDigitsInExtension.Text = "x"
                configure.txtPrefix.Text = "9"
                configure.btnOK.PerformClick()
            End Using
            Assert.Equal({"Sim Line", "0", "0", "9"}, {phone.Settings.Provider, CStr(phone.Settings.DeviceId), CStr(phone.Settings.DigitsInExtension), phone.Settings.Prefix})
        End Using
    End Sub

End Class
