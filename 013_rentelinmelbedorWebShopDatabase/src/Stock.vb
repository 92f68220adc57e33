''' <summary>
''' Holds a stock entry's caption and id, and ToString returns the caption so a Stock shown as text
''' displays its name.
''' </summary>
Public Class Stock
    Public Caption As String
    Public IdStock As Integer
    Public Sub New(ByVal Caption As String, ByVal IdStock As Integer)
        Me.Caption = Caption
        Me.IdStock = IdStock
    End Sub

    Public Overrides Function ToString() As String
        Return Caption
    End Function


End Class

Public Class Stocks
    Inherits System.Collections.ObjectModel.Collection(Of Stock)

End Class
