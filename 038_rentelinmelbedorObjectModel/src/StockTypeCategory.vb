''' <summary>An article category (Warengruppe) below a StockTypeCategoryParent.</summary>
Public Class StockTypeCategory
    Public IdStockTypeCategory As Integer
    Public IdStockTypeCategoryParent As Integer
    Public Caption As String
End Class

''' <summary>A group of article categories.</summary>
Public Class StockTypeCategoryParent
    Public IdStockTypeCategoryParent As Integer
    Public Caption As String
End Class

''' <summary>The owner of articles.</summary>
Public Class Owner
    Public IdOwner As Integer
    Public Caption As String
End Class
