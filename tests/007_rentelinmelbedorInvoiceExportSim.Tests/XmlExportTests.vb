Imports System.IO
Imports System.Xml
Imports rentelin.Framework.Data
Imports rentelin.melbedor.InvoiceExport
Imports rentelin.melbedor.InvoiceExport.SimpleXML
Imports Xunit

Public Class XmlExportTests

    <Fact>
    Public Sub ExportWritesInvoicesPaymentsAndPurchaseInvoicesWithTheirAccounts()
        Dim folder As String = ExportDatabase.Create()
        ' The ampersand and umlaut check that the caption survives XML escaping and the file's
        ' encoding.
        DataService.ExecuteNonQuery("UPDATE Invoice SET Caption = 'Bühne & Licht' WHERE IdInvoice = 1")

        Assert.Equal(0, ExportDatabase.Export(GetType(Exporter), folder, "--invoices", "1", "--payments", "1", "--purchaseinvoices", "1"))

        Dim document As New XmlDocument()
        ' Single() requires exactly one XML file in the export folder.
        document.Load(Directory.GetFiles(folder, "*.xml").Single())
        Dim rows As XmlNodeList = document.SelectNodes("/Rechnungsexport/Rechungsposition")
        Assert.Equal(3, rows.Count)
        ' Gross sums are in cents: invoice 500 × 1.19 gives 59500 with a minus sign, payment 595
        ' gives 59500 on cash account 1000, purchase 50 × 1.19 gives 5950; 1776 and 1576 are the
        ' VatType2InvoiceAccount rows of the revenue and purchase accounts.
        Assert.Equal("-|59500|1776", Row(rows(0)))
        Assert.Equal("+|59500|1000", Row(rows(1)))
        Assert.Equal("+|5950|1576", Row(rows(2)))
        ' The purchase row carries the vendor's number L-4711, not ER-1.
        Assert.Equal("L-4711", rows(2).SelectSingleNode("Rechnungsnummer").InnerText)
        Assert.Equal("Bühne & Licht", rows(0).SelectSingleNode("Bezeichnung").InnerText)
    End Sub

    ''' <summary>
    ''' Joins sign, gross sum and account with '|' so one Equal checks all three.
    ''' </summary>
    Private Function Row(ByVal node As XmlNode) As String
        Return node.SelectSingleNode("Vorzeichen").InnerText & "|" & node.SelectSingleNode("Brutto_Summe").InnerText & "|" & node.SelectSingleNode("Eingangkonto").InnerText
    End Function

    <Fact>
    Public Sub InvalidInvoiceEndsInItsMessage()
        Dim folder As String = ExportDatabase.Create()
        Dim output As New StringWriter()
        Console.SetOut(output)

        Assert.Equal(2, ExportDatabase.Export(GetType(Exporter), folder, "--invoices", "2"))

        ' Invoice 2 has no AddressAccount, hence NoDebitorAccount, exit code 2 and an empty
        ' folder.
        Assert.Contains(New ValidationException(e_ValidationError.NoDebitorAccount).Message, output.ToString())
        Assert.Empty(Directory.GetFiles(folder))
    End Sub

End Class
