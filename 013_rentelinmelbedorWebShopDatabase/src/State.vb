''' <summary>
''' Holds a state's caption and id, and ToString returns the caption so a State shown as text
''' displays its name.
''' </summary>
Public Class State
    Public Caption As String
    Public IdState As Integer

    Public Sub New(ByVal Caption As String, ByVal IdState As Integer)
        Me.Caption = Caption
        Me.IdState = IdState
    End Sub

    Public Overrides Function ToString() As String
        Return Caption
    End Function


End Class

Public Class States
    Inherits System.Collections.ObjectModel.Collection(Of State)

End Class
