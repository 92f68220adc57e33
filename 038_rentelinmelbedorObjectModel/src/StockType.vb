''' <summary>
''' A stock type (article) of the main application's object model.
''' </summary>
Public Class StockType
End Class
