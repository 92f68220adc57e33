Partial Public Class StockType
    ''' <summary>
    ''' Set to the same id as ID by the OfficeBar constructor.
    ''' </summary>
    Public IdStockType As Integer
    Public Caption As String
End Class
