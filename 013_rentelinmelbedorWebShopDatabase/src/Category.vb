''' <summary>
''' Holds one catalogue category, its caption and id, and owns a SubCategorys list created with this
''' category as the parent.
''' </summary>
Public Class Category

    Public Caption As String
    Public IdCategory As Integer
    Public SubCategorys As New SubCategorys(Me)

    Public Sub New(ByVal Caption As String, ByVal IdCategory As Integer)
        Me.Caption = Caption
        Me.IdCategory = IdCategory
    End Sub


End Class

Public Class Categorys
    Inherits System.Collections.ObjectModel.Collection(Of Category)

End Class
