Imports System.IO
Imports rentelin.Framework.Data
Imports rentelin.melbedor.InvoiceExport
Imports rentelin.melbedor.InvoiceExport.Visma
Imports Xunit

Public Class VismaExportTests

    <Fact>
    Public Sub ExportWritesHeaderAndLinesWithTheDeliverySettings()
        ' Create builds the export database and returns an empty output folder, which the tests
        ' check for the written file.
        Dim folder As String = ExportDatabase.Create()
        ' Adds a payment to invoice 2 and sets its items' account to 0 before the export.
        DataService.ExecuteNonQuery("INSERT INTO InvoicePayment VALUES (2, 1, '1000', '2024-06-20 00:00:00', 100);" &
            "UPDATE InvoiceItem SET IdInvoiceAccount = 0 WHERE IdInvoice = 2")

        ' Export returns exit code 0 on success. "--set" passes DeliveryCustomerName, which
        ' appears as "Halle 3" in the header line.
        Assert.Equal(0, ExportDatabase.Export(GetType(Exporter), folder, "--invoices", "1", "--payments", "1", "--vat", "19", "--set", "DeliveryCustomerName=Halle 3"))

        ' The file is read with code page 1252 and split on CRLF, dropping empty entries.
        Dim lines() As String = File.ReadAllText(Path.Combine(folder, "Visma Global.csv"), System.Text.Encoding.GetEncoding(1252)).Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal(7, lines.Length)
        Assert.StartsWith("""OH"",""BV-001"",050624,050624,,""Lars Lager"",10001,""Halle 3"",""Lev_adresse_1""", lines(0))
        Assert.StartsWith("""OL"",""Utleie"",""Fest""", lines(1))
        Assert.StartsWith("""OL"",""Utleie"",""Aufbau""", lines(3))
        Assert.StartsWith("""OL"",""Utleie"",""Podest""", lines(4))
        ' Amounts are written with two decimals between commas, for example 250.00 for the
        ' "Podest" line.
        Assert.Contains(",250.00,", lines(4))
        Assert.StartsWith("""OH"",""BV-001"",100624,", lines(5))
        Assert.Contains(",-595.00,", lines(6))
    End Sub

    <Fact>
    Public Sub QuoteInACaptionIsDoubled()
        Dim folder As String = ExportDatabase.Create()
        DataService.ExecuteNonQuery("UPDATE InvoiceItem SET Caption = 'Podest ""XL""' WHERE IdInvoiceItem = 1")

        Assert.Equal(0, ExportDatabase.Export(GetType(Exporter), folder, "--invoices", "1"))

        ' A quote inside a quoted CSV field is doubled, so Podest "XL" is written as "Podest
        ' ""XL""".
        Assert.Contains("""OL"",""Utleie"",""Podest """"XL"""""",", File.ReadAllText(Path.Combine(folder, "Visma Global.csv")))
    End Sub

    <Fact>
    Public Sub CancelInvoiceTurnsTheSign()
        Dim folder As String = ExportDatabase.Create()
        ' Invoice type 3 turns the sign of the amounts, so the 250.00 line is written as -250.00.
        DataService.ExecuteNonQuery("UPDATE Invoice SET IdInvoiceType = 3 WHERE IdInvoice = 1")

        Assert.Equal(0, ExportDatabase.Export(GetType(Exporter), folder, "--invoices", "1"))

        Assert.Contains(",-250.00,", File.ReadAllText(Path.Combine(folder, "Visma Global.csv")))
    End Sub

    <Fact>
    Public Sub InvalidInvoiceEndsInItsMessage()
        Dim folder As String = ExportDatabase.Create()
        Dim output As New StringWriter()
        Console.SetOut(output)

        ' Invoice 2 fails validation, so the exit code is 2, the validation message goes to the
        ' console, and no file is written.
        Assert.Equal(2, ExportDatabase.Export(GetType(Exporter), folder, "--invoices", "2"))

        Assert.Contains(New ValidationException(e_ValidationError.MissingAddressAccount).Message, output.ToString())
        Assert.Empty(Directory.GetFiles(folder))
    End Sub

    <Fact>
    Public Sub InvoiceWithoutItemsEndsInItsMessage()
        Dim folder As String = ExportDatabase.Create()
        DataService.ExecuteNonQuery("DELETE FROM InvoiceItem WHERE IdInvoice = 1")
        Dim output As New StringWriter()
        Console.SetOut(output)

        ' An invoice with no items also ends in exit code 2, with its own validation message.
        Assert.Equal(2, ExportDatabase.Export(GetType(Exporter), folder, "--invoices", "1"))

        Assert.Contains(New ValidationException(e_ValidationError.MissingInvoiceitem).Message, output.ToString())
    End Sub

End Class
