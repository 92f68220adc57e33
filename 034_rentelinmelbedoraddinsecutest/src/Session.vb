''' <summary>
''' Drives the test device over a serial port through a blocking request and reply exchange. Each
''' call sends a text command with SendCommand, then collects the reply lines with Read.
''' GetTestCount reads the stored count. GetTestResult fetches the x, y and z parts of one entry
''' through MessageBuilder and joins them into a TestResult in TestResults, where an entry with the
''' same index is replaced. It then raises Updated and TestResultReceived. The constructor opens the
''' port and queries the count at once, so a failed exchange surfaces during construction.
''' </summary>
Public Class Session
    Implements IDisposable
    ''' <summary>
    ''' Both events are raised only from MessageBuilder_NewTestResult, once per fetched result, and
    ''' Updated carries only the x message.
    ''' </summary>
    Public Event Updated(ByVal sender As Object, ByVal e As UpdatedEventArgs)
    Public Event TestResultReceived(ByVal sender As Object, ByVal e As TestResultReceivedEventArgs)

    Private blnCountChanged As Boolean = True

    ''' <summary>
    ''' WithEvents lets the Handles clauses at the end of the class attach to this port.
    ''' </summary>
    Private WithEvents SerialConnection As New System.IO.Ports.SerialPort

    Dim Commands As New Queue
    Dim Executing As Boolean = False

    Private WithEvents MessageBuilder As MessageBuilder
    ''' <summary>
    ''' Holds at most one TestResult per device index, because the handler removes an Equals match
    ''' (same Index) before adding.
    ''' </summary>
    Private _TestResults As New ArrayList
    Property TestResults() As ArrayList
        Get
            Return _TestResults
        End Get
        Set(ByVal Value As ArrayList)
            _TestResults = Value
        End Set
    End Property

    ''' <summary>
    ''' A comPort of 3 gives "COM3".
    ''' </summary>
    Sub New(ByVal comPort As Byte)
        SerialConnection.PortName = "COM" + comPort.ToString()
        SerialConnection.BaudRate = 9600
        SerialConnection.Parity = IO.Ports.Parity.None
        SerialConnection.StopBits = IO.Ports.StopBits.One
        SerialConnection.DataBits = 8
        SerialConnection.DtrEnable = False
        SerialConnection.RtsEnable = False
        SerialConnection.Handshake = IO.Ports.Handshake.XOnXOff
        SerialConnection.DiscardNull = True
        ' WriteLine appends this string to every command, and ReadLine splits replies on it. A
        ' reply line ending in a different sequence is not split.
        SerialConnection.NewLine = Environment.NewLine
        ' A ReadLine that waits 3 s without a full line throws TimeoutException, and SendCommand
        ' reuses this limit for its wait on the first reply byte.
        SerialConnection.ReadTimeout = 3000
        SerialConnection.WriteTimeout = 3000

        ' Open runs outside the Try, so if it throws there is nothing to close.
        SerialConnection.Open()

        Try
            MessageBuilder = New MessageBuilder(SerialConnection)

            ' Any failure from here on closes the port before rethrowing, so a failed constructor
            ' does not leave the COM port held.
            GetTestCount()
        Catch
            SerialConnection.Close()
            Throw
        End Try
    End Sub

    Private Function Read() As String

        'The seucitest serial interface is slow. 
        'If we read the whole output with one read call we will likely end up with incomplete messages.
        'Therefore we read per line until we recieve an empty one as a free char exists before and after each line. 
        Dim cbuffer, ReceiveBuffer As String
        ' ReadLine strips the line end, so the collected lines are joined with no separator. If no
        ' line arrives at all, TimeoutException propagates to the caller.
        cbuffer = SerialConnection.ReadLine
        ' ReceiveBuffer starts as Nothing, and VB's += treats Nothing as empty. If the first line
        ' is already empty and no bytes remain, the function returns Nothing.
        While Not cbuffer = ""
            ReceiveBuffer += cbuffer
            cbuffer = SerialConnection.ReadLine
        End While

        ' Drains lines that arrived after the empty one. If the bytes left hold no line end,
        ' ReadLine blocks until ReadTimeout.
        While SerialConnection.BytesToRead > 0
            ReceiveBuffer += SerialConnection.ReadLine()
        End While
        Return ReceiveBuffer
    End Function

    Function GetTestCount() As Integer

        ' blnNoEvents stays True until the end of the method, including during the exchange. On
        ' the early return for an empty reply it is left True.
        MessageBuilder.blnNoEvents = True

        Dim ret As String = ""
        IsTestCountPopulated = False 'Als IMMER auslesen (Grund: 09.04.15/C254 Programm)
        Executing = False 'Temp Fix
        SendCommand("prx?n")

        ret = Replace(Read, vbCrLf, "")
        ' Appending "" turns a Nothing from Read/Replace into "", so the empty check below works.
        ret = (ret & "").Replace(vbLf, "")


        ' With no reply text the previous count is returned unchanged.
        If ret = "" Then
            Return pTestCount
        End If

        ' A reply "PRXx=12" becomes "12" and sets TestCount to 12. Text that CInt cannot convert
        ' sets it to 0.
        ret = ret.Replace("PRXx=", "")

        Try
            TestCount = CInt(ret)
        Catch ex As Exception
            TestCount = 0
        End Try

        MessageBuilder.blnNoEvents = False
        Executing = False


        Return pTestCount
    End Function

    Private IsTestCountPopulated As Boolean

    ''' <summary>
    ''' Public field; assigning it directly bypasses the setter, so IsTestCountPopulated is not set.
    ''' </summary>
    Public pTestCount As Integer
    Property TestCount() As Integer
        Get
            Return pTestCount
        End Get
        Set(ByVal Value As Integer)
            pTestCount = Value
            IsTestCountPopulated = True
        End Set
    End Property

    ''' <summary>
    ''' Only unsent output is discarded, and unread input stays buffered. The first busy-wait has no
    ''' timeout. The second returns once a reply byte has arrived, or throws after ReadTimeout.
    ''' </summary>
    Sub SendCommand(ByVal cmd As String)
        SerialConnection.DiscardOutBuffer()

        ' The command goes out with NewLine appended.
        SerialConnection.WriteLine(cmd)

        ' Spins with no sleep and no timeout until the driver has sent every queued byte.
        Do While SerialConnection.BytesToWrite > 0
        Loop

        System.Threading.Thread.Sleep(50)

        ' Any command containing "del", such as "prx!del5", waits for no reply; whatever has
        ' arrived after the 50 ms is discarded.
        If cmd.IndexOf("del") = -1 Then
            Dim waited As System.Diagnostics.Stopwatch = System.Diagnostics.Stopwatch.StartNew()
            Do While SerialConnection.BytesToRead = 0
                If waited.ElapsedMilliseconds > SerialConnection.ReadTimeout Then
                    Throw New TimeoutException()
                End If
                System.Threading.Thread.Sleep(1)
            Loop
        Else
            SerialConnection.ReadExisting()
        End If
    End Sub


    Private NewTestResultMessage As Message

    Sub GetTestResult(ByVal index As Integer)
        ' Clearing first keeps parts of an earlier index from being combined with this one if a
        ' step throws.
        MessageBuilder.x = Nothing
        MessageBuilder.y = Nothing
        MessageBuilder.z = Nothing

        ' For index 3 the three requests are "prx?3x", "prx?3y" and "prx?3z", each read completely
        ' before the next is sent.
        SendCommand("prx?" & index & "x")
        MessageBuilder.Body = "" 'INIT at the beginning of each command
        MessageBuilder.Body = Read()
        MessageBuilder.x = MessageBuilder.GetMessage

        Executing = False 'TEMP FIX

        SendCommand("prx?" & index & "y")
        MessageBuilder.Body = "" 'INIT at the beginning of each command
        MessageBuilder.Body = Read()
        MessageBuilder.y = MessageBuilder.GetMessage

        Executing = False 'TEMP FIX

        SendCommand("prx?" & index & "z")
        MessageBuilder.Body = "" 'INIT at the beginning of each command
        MessageBuilder.Body = Read()
        MessageBuilder.z = MessageBuilder.GetMessage

        Executing = False 'TEMP FIX

        ' Calling the handler directly bypasses MessageBuilder's event. The TestResult built there
        ' throws ArgumentException if a part has the wrong type or the indexes differ, and then
        ' nothing is stored.
        Me.MessageBuilder_NewTestResult(Nothing, New NewTestResultEventArgs(MessageBuilder.x, MessageBuilder.y, MessageBuilder.z)) 'Nicht via Event an UI senden

    End Sub

    Sub GetTestResults()

        TestResults.Clear()

        ' This local shadows the TestCount property. GetTestCount resets blnNoEvents to False, so
        ' the next line has to set it True again for the loop.
        Dim TestCount As Integer = GetTestCount()
        MessageBuilder.blnNoEvents = True

        Executing = False

        ' A count of 0 fetches nothing and leaves TestResults empty. Results are requested in
        ' ascending index order.
        For i As Integer = 1 To TestCount
            GetTestResult(i)
        Next
        MessageBuilder.blnNoEvents = False

    End Sub

    Sub ClearTestResults()
        TestResults.Clear()
    End Sub

    Sub DeleteMemoryEntries()
        ' The count is read once, and entries are deleted from the highest index down to 1.
        For index As Integer = GetTestCount() To 1 Step -1
            DeleteMemoryEntry(index)
        Next
        TestResults.Clear()
    End Sub

    Sub DeleteMemoryEntry(ByVal index As Integer)
        SendCommand("prx!del" & index)
    End Sub

    Private Sub MessageBuilder_NewTestResult(ByVal sender As Object, ByVal e As NewTestResultEventArgs) Handles MessageBuilder.NewTestResult
        If MessageBuilder.blnNoEvents = False Then
            blnCountChanged = True
        End If

        ' Remove finds the old entry through TestResult.Equals, which compares only Index. The new
        ' result is then appended, so the list order follows the order of arrival.
        Dim Test As New TestResult(e.x, e.y, e.z)
        TestResults.Remove(Test)
        TestResults.Add(Test)
        RaiseEvent Updated(Me, New UpdatedEventArgs(e.x))
        RaiseEvent TestResultReceived(Me, New TestResultReceivedEventArgs(Test))
    End Sub

    Sub Dispose() Implements System.IDisposable.Dispose
        SerialConnection.Close()
    End Sub

    ''' <summary>
    ''' Reading is done synchronously in Read, and these handlers are attached but do nothing.
    ''' </summary>
    Private Sub SerialConnection_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialConnection.DataReceived

    End Sub

    Private Sub SerialConnection_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles SerialConnection.Disposed

    End Sub

    Private Sub SerialConnection_ErrorReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialErrorReceivedEventArgs) Handles SerialConnection.ErrorReceived

    End Sub

    Private Sub SerialConnection_PinChanged(ByVal sender As Object, ByVal e As System.IO.Ports.SerialPinChangedEventArgs) Handles SerialConnection.PinChanged

    End Sub

End Class

Public Class UpdatedEventArgs
    Inherits EventArgs
    Public Message As Message
    Public Sub New(ByVal message As Message)
        Me.Message = message
    End Sub
End Class

Public Class TestResultReceivedEventArgs
    Inherits EventArgs
    Public TestResult As TestResult
    Public Sub New(ByVal testResult As TestResult)
        Me.TestResult = testResult
    End Sub
End Class
