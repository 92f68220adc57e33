' Stand-in for System.IO.Ports.SerialPort, compiled into part 034 in place of Mono's, which throws on
' DiscardNull = True and cannot open a pseudo-terminal (its DTR/RTS ioctl fails there). Only the members
' 034 calls. Like Mono it opens PortName as a device path ("COM4" is a file of that name in the working
' folder), sets the line raw, and reads in the background into a buffer of its own. A pty has no baud rate,
' parity, handshake or modem lines: those settings are kept and not applied.
Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading

Namespace Global.System.IO.Ports

    Public Class SerialPort
        Inherits Component

        ''' <summary>
        ''' None of these three events is ever raised in this stub, unlike .NET, whose DataReceived
        ''' fires on a worker thread when bytes arrive, so incoming data is seen here only through
        ''' BytesToRead, ReadLine or ReadExisting.
        ''' </summary>
        Public Event DataReceived As SerialDataReceivedEventHandler
        Public Event ErrorReceived As SerialErrorReceivedEventHandler
        Public Event PinChanged As SerialPinChangedEventHandler

        Public Property PortName As String = "COM1"
        Public Property BaudRate As Integer = 9600
        Public Property Parity As Parity = Parity.None
        Public Property StopBits As StopBits = StopBits.One
        Public Property DataBits As Integer = 8
        Public Property DtrEnable As Boolean
        Public Property RtsEnable As Boolean
        Public Property Handshake As Handshake = Handshake.None
        Public Property DiscardNull As Boolean
        Public Property NewLine As String = vbLf
        Public Property ReadTimeout As Integer = -1
        ''' <summary>
        ''' WriteTimeout is kept and never used, so WriteLine here never throws TimeoutException, as
        ''' the .NET class can.
        ''' </summary>
        Public Property WriteTimeout As Integer = -1

        Private _stream As FileStream
        Private ReadOnly _input As New List(Of Byte)

        <DllImport("libc")> Private Shared Function tcgetattr(ByVal fd As Integer, ByVal termios As Byte()) As Integer
        End Function
        <DllImport("libc")> Private Shared Sub cfmakeraw(ByVal termios As Byte())
        End Sub
        <DllImport("libc")> Private Shared Function tcsetattr(ByVal fd As Integer, ByVal actions As Integer, ByVal termios As Byte()) As Integer
        End Function

        ''' <summary>
        ''' Calling Open on a port that is already open opens a second stream in place of the first,
        ''' where .NET throws InvalidOperationException.
        ''' </summary>
        Public Sub Open()
            _stream = New FileStream(PortName, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
            Dim fd As Integer = _stream.SafeFileHandle.DangerousGetHandle().ToInt32()
            Dim termios(255) As Byte
            If tcgetattr(fd, termios) = 0 Then
                cfmakeraw(termios)
                ' c_cc[VTIME] = 1, c_cc[VMIN] = 0 (glibc layout): a read gives up after 100 ms, so the
                ' reader sees Close.
                termios(17 + 5) = 1
                termios(17 + 6) = 0
                tcsetattr(fd, 0, termios)
            End If
            Dim reader As New Thread(AddressOf ReadLoop)
            reader.IsBackground = True
            reader.Start(_stream)
        End Sub

        Private Sub ReadLoop(ByVal stream As Object)
            Dim chunk(255) As Byte
            Try
                Do While stream Is _stream
                    Dim n As Integer = CType(stream, FileStream).Read(chunk, 0, chunk.Length)
                    SyncLock _input
                        For i As Integer = 0 To n - 1
                            If Not (DiscardNull AndAlso chunk(i) = 0) Then _input.Add(chunk(i))
                        Next
                        Monitor.PulseAll(_input)
                    End SyncLock
                Loop
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is ObjectDisposedException
            End Try
        End Sub

        Private Sub CheckOpen()
            If _stream Is Nothing Then Throw New InvalidOperationException("The port is closed.")
        End Sub

        Public ReadOnly Property BytesToRead As Integer
            Get
                CheckOpen()
                SyncLock _input
                    Return _input.Count
                End SyncLock
            End Get
        End Property

        ''' <summary>Writes go straight to the line, so nothing waits to be sent.</summary>
        Public ReadOnly Property BytesToWrite As Integer
            Get
                CheckOpen()
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' This only checks that the port is open, where .NET also drops bytes still queued for
        ''' sending; such bytes never exist here.
        ''' </summary>
        Public Sub DiscardOutBuffer()
            CheckOpen()
        End Sub

        Public Sub WriteLine(ByVal text As String)
            CheckOpen()
            Dim bytes As Byte() = Encoding.ASCII.GetBytes(text & NewLine)
            _stream.Write(bytes, 0, bytes.Length)
            _stream.Flush()
        End Sub

        Public Function ReadLine() As String
            CheckOpen()
            Dim eol As Byte() = Encoding.ASCII.GetBytes(NewLine)
            Dim deadline As DateTime = DateTime.UtcNow.AddMilliseconds(ReadTimeout)
            SyncLock _input
                Do
                    For at As Integer = 0 To _input.Count - eol.Length
                        Dim found As Boolean = True
                        For k As Integer = 0 To eol.Length - 1
                            If _input(at + k) <> eol(k) Then found = False : Exit For
                        Next
                        If found Then
                            Dim line As String = Encoding.ASCII.GetString(_input.ToArray(), 0, at)
                            _input.RemoveRange(0, at + eol.Length)
                            Return line
                        End If
                    Next
                    If ReadTimeout < 0 Then
                        Monitor.Wait(_input)
                    ElseIf DateTime.UtcNow >= deadline OrElse Not Monitor.Wait(_input, deadline - DateTime.UtcNow) Then
                        Throw New TimeoutException("The operation has timed out.")
                    End If
                Loop
            End SyncLock
        End Function

        Public Function ReadExisting() As String
            CheckOpen()
            SyncLock _input
                Dim text As String = Encoding.ASCII.GetString(_input.ToArray())
                _input.Clear()
                Return text
            End SyncLock
        End Function

        Public Sub Close()
            Dispose()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If _stream IsNot Nothing Then
                Dim stream As FileStream = _stream
                _stream = Nothing
                stream.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
