Imports System.IO
Imports rentelin.melbedor.InvoiceExport
Imports rentelin.melbedor.InvoiceExport.Datev
Imports Xunit

Public Class DatevExportTests

    <Fact>
    Public Sub ExportWritesBookingAndPreInfoFilesInBlocksAndArchivesThem()
        Dim folder As String = ExportDatabase.Create()
        ' A DE002 is planted before the run; afterwards the test expects a DE002.notej beside the
        ' new DE001.
        File.WriteAllText(Path.Combine(folder, "DE002"), "")

        Assert.Equal(0, ExportDatabase.Export(GetType(Exporter), folder, "--invoices", "1", "--payments", "1", "--purchaseinvoices", "1", "--vat", "19"))

        Dim data() As Byte = File.ReadAllBytes(Path.Combine(folder, "DE001"))
        ' Code page 850 maps each character to one byte, so a character index in records is also
        ' the byte offset in data, which the separator check below relies on.
        Dim records As String = System.Text.Encoding.GetEncoding(850).GetString(data)
        ' The booking file is padded to whole 256-byte blocks.
        Assert.Equal(0, data.Length Mod 256)
        ' Invoice 1 is 500 net at 19 %, so 595.00 gross, written in cents as 59500; the invoice
        ' carries a minus sign and its payment a plus.
        Assert.Contains("-59500a10001b001c", records)
        Assert.Contains("+59500a10001bBV001c", records)
        Assert.Contains("+5010a70002bL4711c", records)
        Assert.Contains("x5010yz", records)
        ' The field separator after the caption, Chr(28), is the byte 0x1C.
        Assert.Equal(&H1C, CInt(data(records.IndexOf(Chr(30) & "Fest") + 5)))
        Assert.True(File.Exists(Path.Combine(folder, "DE002.notej")))
        ' Single() requires exactly one run subfolder in the archive folder, and its DE001 must
        ' match the written file byte for byte.
        Dim archive As String = Directory.GetDirectories(Path.Combine(folder, "DATEV_Archiv")).Single()
        Assert.Equal(data, File.ReadAllBytes(Path.Combine(archive, "DE001")))
        Assert.True(File.Exists(Path.Combine(archive, "DV01")))
    End Sub

    <Fact>
    Public Sub InvalidInvoiceEndsInItsMessageAndTheSettingsAreKept()
        Dim folder As String = ExportDatabase.Create()
        Dim output As New StringWriter()
        Console.SetOut(output)

        ' Invoice 2 lacks an address account, so validation fails with exit code 2; the two --set
        ' values are stored even so.
        Assert.Equal(2, ExportDatabase.Export(GetType(Exporter), folder, "--invoices", "2", "--set", "Beraternummer=1234", "--set", "Mandantennummer=42"))
        Assert.Contains(New ValidationException(ValidationException.e_ValidationError.AdressTokenMissing).Message, output.ToString())
        ' Nothing is written to the export folder when validation fails.
        Assert.Empty(Directory.GetFiles(folder))

        Assert.Equal(0, ExportDatabase.Export(GetType(Exporter), folder, "--invoices", "1"))
        ' The second run passes no --set, yet DV01 carries 1234 and 42 zero-padded, so the
        ' settings outlived the failed run.
        Assert.Contains("11EJ000123400042", File.ReadAllText(Path.Combine(folder, "DV01")))
    End Sub

End Class
