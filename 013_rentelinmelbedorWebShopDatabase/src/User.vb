''' <summary>
''' Holds a user's id, caption and e-mail address, and ToString returns the caption so an ejUser
''' shown as text displays that caption.
''' </summary>
Public Class ejUser
    Public IdUser As Integer
    Public Caption As String
    Public eMail As String

    Public Sub New(ByVal IdUser As Integer, ByVal Caption As String, ByVal eMail As String)
        Me.IdUser = IdUser
        Me.Caption = Caption
        Me.eMail = eMail
    End Sub

    Public Overrides Function ToString() As String
        Return Caption
    End Function


End Class

Public Class ejUsers
    Inherits System.Collections.ObjectModel.Collection(Of ejUser)

End Class
