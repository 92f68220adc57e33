''' <summary>
''' Holds a country's caption and id, and ToString returns the caption so any list or text showing a
''' Country displays its name.
''' </summary>
Public Class Country
    Public Caption As String
    Public IdCountry As Integer

    Public Sub New(ByVal Caption As String, ByVal IdCountry As Integer)
        Me.Caption = Caption
        Me.IdCountry = IdCountry
    End Sub

    Public Overrides Function ToString() As String
        Return Caption
    End Function


End Class

Public Class Countrys
    Inherits System.Collections.ObjectModel.Collection(Of Country)

End Class
