Imports System.IO
Imports rentelin.Framework.Data
Imports rentelin.melbedor.InvoiceExport
Imports rentelin.melbedor.InvoiceExport.Varial
Imports Xunit

Public Class VarialExportTests

    <Fact>
    Public Sub ExportWritesFixedWidthBookingLinesWithCountersAndSettings()
        Dim folder As String = ExportDatabase.Create()
        ' Adds a second item to invoice 1 and a payment of 100 on it, so the export below yields
        ' three booking lines.
        DataService.ExecuteNonQuery("INSERT INTO InvoiceItem VALUES (3, 1, 'Kabel', 2, 1, 0.19, 10, 1, 1, 1, 1, 0, 1);" &
            "INSERT INTO InvoicePayment VALUES (2, 1, '1000', '2024-06-20 00:00:00', 100)")

        ' Each --set takes "name=value" with the setting's full name; company number 7 appears
        ' zero-padded as "007" after "ej" at the start of every line, and tax key 9 appears as
        ' "009" at offset 160.
        Assert.Equal(0, ExportDatabase.Export(GetType(Exporter), folder, "--invoices", "1", "--payments", "1", "--vat", "19", "--set", "Firmennummer (3stellig)=7", "--set", "Steuerschlüssel (max. 3stellig)=9"))

        Dim lines() As String = File.ReadAllLines(Path.Combine(folder, "XXSEQINP"))
        Assert.Equal(3, lines.Length)
        Assert.All(lines, Sub(line) Assert.Equal(632, line.Length))
        Assert.All(lines, Sub(line) Assert.StartsWith("ej007", line))
        Assert.All(lines, Sub(line) Assert.Equal("009", line.Substring(160, 3)))
        Assert.Equal({"00000100001", "00000100002", "00000100001"}, lines.Select(Function(line) line.Substring(17, 11)))
    End Sub

    <Fact>
    Public Sub AmountsAreWholeCentsAndTheTaxFieldHoldsTheVat()
        Dim folder As String = ExportDatabase.Create()
        ' With factor 1 and price 10.01 at 19 %, the gross is 11.9119 and the VAT is 1.9019.
        DataService.ExecuteNonQuery("UPDATE InvoiceItem SET Price = 10.01, Factor = 1 WHERE IdInvoiceItem = 1")

        Assert.Equal(0, ExportDatabase.Export(GetType(Exporter), folder, "--invoices", "1", "--vat", "19"))

        ' Offset 115 holds two 15-character fields, each 14 digits of whole cents plus a sign:
        ' 1191 with "-" for the gross and 190 with "+" for the VAT, so fractions of a cent are
        ' dropped.
        Assert.Equal("00000000001191-00000000000190+", File.ReadAllLines(Path.Combine(folder, "XXSEQINP"))(0).Substring(115, 30))
    End Sub

    <Fact>
    Public Sub InvoiceWithoutItemsEndsInItsMessage()
        Dim folder As String = ExportDatabase.Create()
        ' Removing every item of invoice 1 leaves an invoice with nothing to book, and the export
        ' must then stop with exit code 2.
        DataService.ExecuteNonQuery("DELETE FROM InvoiceItem WHERE IdInvoice = 1")
        Dim output As New StringWriter()
        Console.SetOut(output)

        Assert.Equal(2, ExportDatabase.Export(GetType(Exporter), folder, "--invoices", "1"))

        Assert.Contains("An invoice has no invoice items.", output.ToString())
    End Sub

    <Fact>
    Public Sub InvalidInvoiceEndsInItsMessage()
        Dim folder As String = ExportDatabase.Create()
        Dim output As New StringWriter()
        Console.SetOut(output)

        ' Invoice 2 fails validation, so the German message is printed and, as in the text export,
        ' no file is written at all.
        Assert.Equal(2, ExportDatabase.Export(GetType(Exporter), folder, "--invoices", "2"))

        Assert.Contains("Bitte geben Sie eine Debitorennummer an.", output.ToString())
        Assert.Empty(Directory.GetFiles(folder))
    End Sub

End Class
