' Turns one line of tester text, held in MessageBuilder.Body, into a typed Message, and keeps up
' to three result messages in x, y and z. Assigning a non-null message to x, y or z raises the
' matching event with an index from TestResult.GetIndex. GetMessage reads y to tell the two
' 25-field results apart, so what a caller has assigned to y decides whether the next such line
' becomes a Y or a Z result.
Imports System.IO.Ports
Imports System

Public Class Message
    Private _Body As String
    Public Type As e_MessageType

    Public Sub New(ByVal body As String, ByVal type As e_MessageType)
        Me.Body = body
        Me.Type = type
    End Sub
    Public Property Body() As String
        Get
            Return _Body
        End Get
        Set(ByVal Value As String)
            _Body = Value
        End Set
    End Property

    ''' <summary>
    ''' Trims only the returned text; Body keeps any surrounding whitespace.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Body.Trim
    End Function

End Class

Public Class MessageBuilder
    Private WithEvents SerialConnection As SerialPort
    Event NewMessage(ByVal sender As Object, ByVal e As NewMessageEventArgs)
    Event NewXMessage(ByVal sender As Object, ByVal e As NewXMessageEventArgs)
    Event NewYMessage(ByVal sender As Object, ByVal e As NewYMessageEventArgs)
    Event NewZMessage(ByVal sender As Object, ByVal e As NewZMessageEventArgs)
    Event NewTestResult(ByVal sender As Object, ByVal e As NewTestResultEventArgs)


    ''' <summary>
    ''' Input line read by GetMessage; a Nothing value fails at the first Body.IndexOf call.
    ''' </summary>
    Public Body As String
    Public blnNoEvents As Boolean = False


    Public Sub New(ByVal serialConnection As SerialPort)
        Me.SerialConnection = serialConnection
    End Sub

    Private _x As Message
    Public Property x() As Message
        Get
            Return _x
        End Get
        Set(ByVal Value As Message)
            _x = Value
            ' Assigning Nothing clears the slot without raising an event; the y and z setters
            ' behave the same way.
            If Not Value Is Nothing Then
                RaiseEvent NewXMessage(Me, New NewXMessageEventArgs(TestResult.GetIndex(x)))
            End If
        End Set
    End Property

    Private _y As Message
    Public Property y() As Message
        Get
            Return _y
        End Get
        Set(ByVal Value As Message)
            _y = Value
            If Not Value Is Nothing Then
                RaiseEvent NewYMessage(Me, New NewYMessageEventArgs(TestResult.GetIndex(y)))
            End If
        End Set
    End Property

    Private _z As Message
    Public Property z() As Message
        Get
            Return _z
        End Get
        Set(ByVal Value As Message)
            _z = Value
            If Not Value Is Nothing Then
                RaiseEvent NewZMessage(Me, New NewZMessageEventArgs(TestResult.GetIndex(z)))

            End If
        End Set
    End Property



    ''' <summary>
    ''' The checks run in a fixed order: the exact literals and the character code 3 test come
    ''' before the no-semicolon test, because those bodies contain no semicolon and would otherwise
    ''' be taken as a test count.
    ''' </summary>
    Public Function GetMessage() As Message
        Dim arrElements() As String = Split(Body, ";")

        If Me.Body = ".Nx" Then
            Return New Message(Me.Body, e_MessageType.NoTestResult)
        End If

        If Me.Body = "KEY!ON" Then
            Return New Message(Me.Body, e_MessageType.KeyOn)
        End If

        If Me.Body = "KEY!OFF" Then
            Return New Message(Me.Body, e_MessageType.KeyOff)
        End If

        If Me.Body.IndexOf(Chr(3)) >= 0 Then
            Return New Message(Me.Body, e_MessageType.DialTurned)
        End If

        If Me.Body = "PRX" Then
            Return New Message(Me.Body, e_MessageType.NewTest)
        End If

        If Me.Body = ".Yx" Then
            '   Nr xxx von PATS gelöscht
            Return New Message(Me.Body, e_MessageType.MemoryEntryDeleted)
        End If

        ' A body without a semicolon is read as "name=count": the text between the first and any
        ' second '=' becomes the body, and a body without '=' makes index (1) throw
        ' IndexOutOfRangeException.
        If Me.Body.IndexOf(";") < 0 Then
            Return New Message(Me.Body.Split("="c)(1), e_MessageType.TestCount)
        End If


        ' Six fields means five semicolons. Split with a limit of 2 keeps everything after the
        ' first '=', including further '=' signs; only this branch trims first, though
        ' Message.ToString trims anyway.
        If arrElements.GetLength(0) = 6 Then
            Return New Message(Split(Body.Trim, "=", 2)(1), e_MessageType.XTestResult)
        End If

        ' Two 25-field lines are told apart only by y: while y is Nothing the line is a Y result,
        ' and once the caller has set y it is a Z result. Unless y is set back to Nothing, every
        ' later 25-field line is a Z result.
        If arrElements.GetLength(0) = 25 Then
            If y Is Nothing Then
                Return New Message(Split(Body, "=", 2)(1), e_MessageType.YTestResult)
            Else
                Return New Message(Split(Body, "=", 2)(1), e_MessageType.ZTestResult)
            End If

        End If

        ' Reached by any line with semicolons whose field count is neither 6 nor 25.
        Throw New ArgumentException("A message object could not be generated using the supplied text.")
    End Function

End Class
