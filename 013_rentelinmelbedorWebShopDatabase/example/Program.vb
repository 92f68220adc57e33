Imports rentelin.melbedor.WebShop.Database

''' <summary>
''' Example for part 013, doing what the shop client (032) does with it: searches the catalogue for
''' the term on the command line and prints the hits, puts the first two into an order and prints the
''' order XML and the customer mail text from the shop's template.
''' Run: mono 013_rentelinmelbedorWebShopDatabase/example/bin/Debug/net48/ShopExample.exe Zoll
''' </summary>
Module Program

    Function Main(ByVal args() As String) As Integer
        If args.Length < 1 Then
            Console.WriteLine("usage: ShopExample <search term>")
            Return 1
        End If
        Dim esDB As New SourceDB
        Dim hits As Items = esDB.GetSearchResult(args(0))
        For Each oItem As Item In hits
            Console.WriteLine(oItem.Parent.Parent.Caption & " / " & oItem.Parent.Caption & " / " & oItem.Caption & ": " & oItem.SingleItemPrice.ToString("N2"))
        Next

        Dim oShopOrderMessage As New ShopOrderMessage
        oShopOrderMessage.Name1 = "Beispiel GmbH"
        oShopOrderMessage.ProjectName = "Sommerfest"
        oShopOrderMessage.StartDate = Today
        oShopOrderMessage.EndDate = Today.AddDays(2)
        For i As Integer = 0 To Math.Min(2, hits.Count) - 1
            oShopOrderMessage.AddItem(New ShopOrderItem(hits(i).IdStockType, 1, hits(i).SingleItemPrice, hits(i).Caption))
        Next

        Console.WriteLine(oShopOrderMessage.GetXMLMessage)
        Console.WriteLine(oShopOrderMessage.GetCustomerEmailText(esDB.Settings.CustomerEmailTextTemplate))
        Return 0
    End Function

End Module
