Imports System.Globalization
Imports System.Threading
Imports System.Xml.Linq
Imports rentelin.melbedor.WebShop.Database
Imports Xunit

Public Class WebShopDatabaseTests

    <Fact>
    Public Sub GetSearchResult_EmptyAndStarGiveAll_TextMatchesCaptionIgnoringCase()
        ' The search runs over the database's five entries. Both "" and "*" mean no filter.
        Dim db As New SourceDB
        Assert.Equal(5, db.GetSearchResult("").Count)
        Assert.Equal(5, db.GetSearchResult("*").Count)

        ' Matching is a case-insensitive substring test on Caption, so "LAUTSPRECHER" finds
        ' "Aktivlautsprecher 12 Zoll". Each hit carries its category chain through Parent.
        Dim found = db.GetSearchResult("LAUTSPRECHER")
        Assert.Equal("Aktivlautsprecher 12 Zoll", Assert.Single(found).Caption)
        Assert.Equal("Lautsprecher", found(0).Parent.Caption)
        Assert.Equal("Tontechnik", found(0).Parent.Parent.Caption)
        ' No match yields an empty collection, not Nothing.
        Assert.Empty(db.GetSearchResult("Kabeltrommel"))
    End Sub

    <Fact>
    Public Sub GetXMLMessage_WritesHeaderAndItems()
        ' de-DE is set so that a culture-dependent writer would show up: Factor 2.5 must come out
        ' as "2.5", not "2,5". The UTC start date must be written in ISO form without an offset.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Dim msg As New ShopOrderMessage
        ' The ampersand checks XML escaping. XDocument.Parse would reject a raw "&".
        msg.Name1 = "Müller & Söhne"
        msg.CustomerCode = "K-7"
        msg.Line1 = "Hauptstraße 1"
        msg.StartDate = New Date(2026, 3, 1, 8, 0, 0, DateTimeKind.Utc)
        msg.AddItem(New ShopOrderItem(101, 2.5, 35, "Aktivlautsprecher 12 Zoll"))

        Dim order = XDocument.Parse(msg.GetXMLMessage).Root.Element("ShopOrder")
        Dim address = order.Element("Header").Element("Address")
        Assert.Equal("Müller & Söhne", address.Element("Name1").Value)
        Assert.Equal("K-7", address.Element("Addressnumber").Value)
        Assert.Equal("Hauptstraße 1", address.Element("Street").Value)
        Assert.Equal("2026-03-01T08:00:00", order.Element("Header").Element("StartDate").Value)
        ' OrderId is generated fresh for each message, so only its GUID form is checked.
        Assert.True(Guid.TryParse(order.Element("Header").Element("OrderId").Value, Nothing))
        Dim item = order.Element("Body").Element("Items").Element("Item")
        Assert.Equal("101", item.Element("IdStockType").Value)
        Assert.Equal("2.5", item.Element("Factor").Value)
        Assert.Equal("35", item.Element("Price").Value)
    End Sub

    <Fact>
    Public Sub GetCustomerEmailText_FillsShopTemplateWithPaddedItemRows()
        ' The invariant culture fixes the number format so the expected rows are predictable, for
        ' example 1234.5 printed as "1,234.50".
        Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
        Dim db As New SourceDB
        Dim msg As New ShopOrderMessage
        msg.Name1 = "Müller"
        msg.AddItem(New ShopOrderItem(101, 2, 35, "Aktivlautsprecher 12 Zoll"))
        msg.AddItem(New ShopOrderItem(202, 10, 1234.5, "Stativ"))

        Dim text = msg.GetCustomerEmailText(db.Settings.CustomerEmailTextTemplate)

        Assert.StartsWith("Guten Tag Müller," & vbCrLf, text)
        Assert.DoesNotContain("{", text)
        ' Quantity is right-aligned in six characters ("     2", "    10"). The caption is
        ' left-aligned and padded to 27: "Aktivlautsprecher 12 Zoll" is 25 characters plus 2
        ' spaces, "Stativ" is 6 plus 21.
        Assert.Contains("     2 Aktivlautsprecher 12 Zoll  ", text)
        Assert.Contains("    10 Stativ" & New String(" "c, 21), text)
        ' Item rows end with Environment.NewLine, while the greeting line ends with vbCrLf from
        ' the template. Each row ends with a two-decimal price.
        Assert.Contains(" 1,234.50 " & Environment.NewLine, text)
        Assert.Contains(" 35.00 " & Environment.NewLine, text)
    End Sub

    <Fact>
    Public Sub GetTextValue_GivesGermanTextAndNothingForUnknown()
        Dim texts As New LocalizationText
        Assert.Equal("Warenkorb", texts.GetTextValue(LanguageConstant.ShoppingCard))
        Assert.Equal("Ich akzeptiere die AGBs.", texts.GetTextValue(LanguageConstant.AGBAccept))
        Assert.Equal("Weiter", texts.GetTextValue(LanguageConstant.CTRL_NextStep))
        ' A value outside the enum gives Nothing rather than an exception.
        Assert.Null(texts.GetTextValue(CType(999, LanguageConstant)))
    End Sub

End Class
