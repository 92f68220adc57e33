''' <summary>
''' Event-argument classes for the events declared in MessageBuilder: one carries a single Message,
''' one carries the x, y and z messages together, and three carry an integer index.
''' </summary>
Public Class NewMessageEventArgs
    Inherits EventArgs
    Public Message As Message

    Public Sub New(ByVal message As Message)
        Me.Message = message
    End Sub
End Class

Public Class NewTestResultEventArgs
    Inherits EventArgs
    Public x As Message
    Public y As Message
    Public z As Message

    Public Sub New(ByVal x As Message, ByVal y As Message, ByVal z As Message)
        Me.x = x
        Me.y = y
        Me.z = z
    End Sub
End Class

Public Class NewXMessageEventArgs
    Inherits EventArgs
    ''' <summary>
    ''' Value of TestResult.GetIndex for the message just stored in MessageBuilder.x; the Y and Z
    ''' classes carry the same for y and z.
    ''' </summary>
    Public Index As Integer

    Public Sub New(ByVal index As Integer)
        Me.Index = index
    End Sub
End Class

Public Class NewYMessageEventArgs
    Inherits EventArgs
    Public index As Integer
    Public Sub New(ByVal index As Integer)
        Me.index = index
    End Sub
End Class

Public Class NewZMessageEventArgs
    Inherits EventArgs
    Public index As Integer
    Public Sub New(ByVal index As Integer)
        Me.index = index
    End Sub
End Class
