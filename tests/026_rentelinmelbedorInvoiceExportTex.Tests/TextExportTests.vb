Imports System.IO
Imports rentelin.Framework.Data
Imports rentelin.melbedor.InvoiceExport
Imports rentelin.melbedor.InvoiceExport.Text
Imports Xunit

Public Class TextExportTests

    <Fact>
    Public Sub ExportWritesOneTabSeparatedLinePerInvoiceAccountAndPayment()
        ' ExportDatabase.Create gives an empty output folder over a freshly filled database, and
        ' Export returns the program's exit code, which is 0 here.
        Dim folder As String = ExportDatabase.Create()

        Assert.Equal(0, ExportDatabase.Export(GetType(Exporter), folder, "--invoices", "1", "--payments", "1"))

        ' Single fails unless the export wrote exactly one .txt file; invoice 1 comes out as a "-"
        ' line and payment 1 as a "+" line, both on account 10001 and document BV-001.
        Dim lines() As String = File.ReadAllLines(Directory.GetFiles(folder, "*.txt").Single())
        Assert.Equal(New String() {
            String.Join(vbTab, "-", "595", "1", "10001", "BV-001", "0507240506", "1776", "11.9", "Fest", "DE123", "19"),
            String.Join(vbTab, "+", "595", "1", "10001", "BV-001", "1007241006", "1000", "11.9", "Fest", "DE123", "19")}, lines)
    End Sub

    <Fact>
    Public Sub VatOnInvoiceItemsGivesALinePerItemTaxFactorWithTheItemTypesAccount()
        Dim folder As String = ExportDatabase.Create()
        ' Switching on invoice.vatoninvoiceitem and mapping item type 1 to account 1777 makes the
        ' items count one by one, and item 3's row carries 0.07, which comes out as rate 7.
        DataService.ExecuteNonQuery("INSERT INTO properties VALUES ('invoice.vatoninvoiceitem', 'True');" &
            "INSERT INTO VatType2InvoiceAccount2InvoiceItemType VALUES (1, 1, 1, '1777');" &
            "INSERT INTO InvoiceItem VALUES (3, 1, 'Kabel', 1, 1, 0.07, 10, 1, 1, 1, 1, 0, 1)")

        Assert.Equal(0, ExportDatabase.Export(GetType(Exporter), folder, "--invoices", "1"))

        Dim lines() As String = File.ReadAllLines(Directory.GetFiles(folder, "*.txt").Single())
        ' Only fields 1, 6 and 10 of each line are kept and the result is sorted, so the check
        ' does not depend on line order: one line per tax rate, both on account 1777.
        Assert.Equal({"10.7|1777|7", "595|1777|19"}, lines.Select(Function(line) String.Join("|", line.Split(ControlChars.Tab)(1), line.Split(ControlChars.Tab)(6), line.Split(ControlChars.Tab)(10))).OrderBy(Function(line) line))
    End Sub

    <Fact>
    Public Sub InvalidInvoiceEndsInItsMessage()
        Dim folder As String = ExportDatabase.Create()
        ' Console output is captured because the validation message is only printed, not returned.
        Dim output As New StringWriter()
        Console.SetOut(output)

        ' Exit code 2 marks a failed validation: invoice 2 has no address account, and although
        ' payment 1 is listed first, the folder stays empty, so nothing is written once any
        ' document fails.
        Assert.Equal(2, ExportDatabase.Export(GetType(Exporter), folder, "--payments", "1", "--invoices", "2"))

        Assert.Contains(New ValidationException(e_ValidationError.AddressAccountMissing).Message, output.ToString())
        Assert.Empty(Directory.GetFiles(folder))
    End Sub

End Class
