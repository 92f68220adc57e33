''' <summary>
''' The phone's window: made with the Phone and disposed with it, never shown.
''' </summary>
Public Class Form1
    Inherits Form

    Public Sub New(ByVal phone As Phone, ByVal blnUnvisible As Boolean)
        Me.Text = "melbedor Tapi Utility"
        Me.ShowInTaskbar = False
    End Sub

End Class
