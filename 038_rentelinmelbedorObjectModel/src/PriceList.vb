''' <summary>
''' A price list: its own prices per article (PriceListItem rows).
''' </summary>
Public Class PriceList
    Public ID As Integer
    Public Caption As String

    Public Overrides Function ToString() As String
        Return Caption
    End Function
End Class

''' <summary>
''' The price lists, ordered by caption; New(True) reads them all (a list a ComboBox can show).
''' </summary>
Public Class PriceLists
    Inherits List(Of PriceList)

    Public Sub New(ByVal blnFill As Boolean)
        If Not blnFill Then Exit Sub
        For Each row As DataRow In rentelin.Framework.Data.DataService.ExecuteDataSet("SELECT IdPriceList, Caption FROM PriceList ORDER BY Caption").Tables(0).Rows
            Me.Add(New PriceList With {.ID = CInt(row("IdPriceList")), .Caption = row("Caption").ToString})
        Next
    End Sub
End Class
