Imports System.IO
Imports rentelin.Framework.Data
Imports rentelin.melbedor.InvoiceExport
Imports rentelin.melbedor.InvoiceExport.Quickbooks
Imports Xunit

''' <summary>
''' melbedor export with the QuickBooks plug-in on the stand-in's company file (QBFC_COMPANY_FILE),
''' which holds the Terms of the test rows, the sales tax code and the tax group beforehand.
''' </summary>
Public Class QuickbooksExportTests

    ''' <summary>
    ''' These are the two payment terms that most company files hold. One test passes only Terms(1),
    ''' "10 Tage 2%", so that "14 Tage 2%" is missing from the company.
    ''' </summary>
    Private ReadOnly Terms() As XElement = {<Terms Name="14 Tage 2%" DiscountPct="2" StdDiscountDays="14" StdDueDays="30"/>, <Terms Name="10 Tage 2%" DiscountPct="2" StdDiscountDays="10" StdDueDays="30"/>}
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own export database, its
    ''' own captured console and its own company file.
    ''' </summary>
    Private ReadOnly output As New StringWriter()
    Private ReadOnly folder As String

    Public Sub New()
        folder = ExportDatabase.Create()
        ' Invoice 1 gets the customer name that the first test expects. Account row 3 supplies the
        ' number 1000, which that test expects as the payment's deposit account.
        DataService.ExecuteNonQuery("UPDATE Invoice SET Name1 = 'Verleih' WHERE IdInvoice = 1; INSERT INTO InvoiceAccount VALUES (3, 'Kasse', '1000', 3);")
        Console.SetOut(output)
    End Sub

    ''' <summary>
    ''' The given elements are wrapped in a Company root and saved to a temp file, and
    ''' QBFC_COMPANY_FILE is pointed at that file. The variable is process-wide, so a later call
    ''' switches the export to the new file. The path is returned so a test can reload the file
    ''' after the export and see what was added.
    ''' </summary>
    Private Function Company(ByVal ParamArray entries() As Object) As String
        Dim file As String = Path.GetTempFileName()
        Call New XElement("Company", entries).Save(file)
        Environment.SetEnvironmentVariable("QBFC_COMPANY_FILE", file)
        Return file
    End Function

    Private Function Export(ByVal ParamArray args() As String) As Integer
        ' The database folder always comes first, so Export("--invoices", "1") passes {folder,
        ' "--invoices", "1"}. The result is the exit code: these tests expect 0 on success and 2
        ' when anything is refused.
        Return ExportDatabase.Export(GetType(Exporter), {folder}.Concat(args).ToArray())
    End Function

    <Fact>
    Public Sub ExportCreatesTheMissingListEntriesThenSendsInvoicePaymentAndBill()
        ' Terms, the tax code and the tax group are already present, so the export itself has to
        ' add the customer, the vendor and the accounts before it sends the documents.
        Dim file As String = Company(<Terms Name="30 Tage netto" StdDueDays="30"/>, Terms, <SalesTaxCode Name="Tax"/>, <ItemSalesTaxGroup Name="Tax"/>)

        Assert.Equal(0, Export("--invoices", "1", "--payments", "1", "--purchaseinvoices", "1"))

        Dim root As XElement = XElement.Load(file)
        Dim customer As XElement = root.<Customer>.Single()
        Assert.Equal("Verleih|10001", customer.@Name & "|" & customer.@AccountNumber)
        Assert.Equal("Kabel AG|70002", root.<Vendor>.Single().@Name & "|" & root.<Vendor>.Single().@AccountNumber)
        ' Assert.Equal compares the sequences in order, so the accounts must also be added in
        ' exactly this order.
        Assert.Equal({"1776 atIncome", "1000 atBank", "1576 atExpense", "70002 atAccountsPayable"}, root.<Account>.Select(Function(a) a.@AccountNumber & " " & a.@AccountType))

        Dim invoice As XElement = root.<Invoice>.Single()
        Assert.Equal("BV-001", invoice.@RefNumber)
        Assert.Equal(customer.@ListID, invoice.<CustomerRef>.@ListID)
        Assert.Equal("500", invoice.<ORInvoiceLineAdd>.Single().<InvoiceLineAdd>.@Amount)
        Dim payment As XElement = root.<ReceivePayment>.Single()
        Assert.Equal("595|1000", payment.@TotalAmount & "|" & payment.<DepositToAccountRef>.@FullName)
        ' The descendant axis finds AppliedToTxnAdd at any depth, and the payment has to point at
        ' the TxnID the company gave the invoice.
        Assert.Equal(invoice.@TxnID, payment...<AppliedToTxnAdd>.@TxnID)
        Dim bill As XElement = root.<Bill>.Single()
        Assert.Equal("L-4711|Kabel AG|10 Tage 2%", bill.@RefNumber & "|" & bill.<VendorRef>.@FullName & "|" & bill.<TermsRef>.@FullName)
        Assert.Equal("50", bill.<ORItemLineAdd>.Single().<ItemLineAdd>.@Amount)
    End Sub

    <Fact>
    Public Sub NumbersAlreadyInTheCompanyAreRefused()
        ' BV-001 and L-4711 already exist, so both exports must be refused. The single Invoice
        ' left in the file is the one seeded here.
        Dim file As String = Company(Terms, <ItemSalesTaxGroup Name="Tax"/>, <Invoice RefNumber="BV-001"/>, <Bill RefNumber="L-4711"/>)

        Assert.Equal(2, Export("--invoices", "1"))
        Assert.Equal(2, Export("--purchaseinvoices", "1"))

        Assert.Contains("The Invoice BV-001 already exists in Quickbooks.", output.ToString())
        Assert.Contains("The Purchase Invoice L-4711 already exists in Quickbooks.", output.ToString())
        Assert.Single(XElement.Load(file).<Invoice>)
    End Sub

    <Fact>
    Public Sub AnErrorOfTheCompanyIsTheExportersMessage()
        ' There is no SalesTaxCode in this company, so the company rejects the invoice. Its error
        ' text has to reach the console, and no Invoice may be stored.
        Dim file As String = Company(Terms, <ItemSalesTaxGroup Name="Tax"/>)

        Assert.Equal(2, Export("--invoices", "1"))

        Assert.Contains("There is an invalid reference to QuickBooks SalesTaxCode ""Tax"" in the Invoice.", output.ToString())
        Assert.Empty(XElement.Load(file).<Invoice>)
    End Sub

    <Fact>
    Public Sub ALaterInvoiceTheCompanyRefusesIsReported()
        ' Invoice 2 gets a customer and a tax factor of 0. Its expected error names the tax code
        ' "Non", while invoice 1 still goes through, so BV-001 is the only invoice stored.
        DataService.ExecuteNonQuery("UPDATE Invoice SET Name1 = 'Verleih', AddressAccount = '10001' WHERE IdInvoice = 2; UPDATE InvoiceItem SET TaxFactor = 0 WHERE IdInvoice = 2;")
        Dim file As String = Company(Terms, <SalesTaxCode Name="Tax"/>, <ItemSalesTaxGroup Name="Tax"/>)

        Assert.Equal(2, Export("--invoices", "1,2"))

        Assert.Contains("There is an invalid reference to QuickBooks SalesTaxCode ""Non"" in the Invoice.", output.ToString())
        Assert.Equal("BV-001", XElement.Load(file).<Invoice>.Single().@RefNumber)
    End Sub

    <Fact>
    Public Sub ValidationStopsBeforeAnythingIsSent()
        ' Only "10 Tage 2%" is present, so the "14 Tage 2%" condition of invoice 1 fails
        ' validation. This first company file is the one checked at the end.
        Dim file As String = Company(Terms(1), <ItemSalesTaxGroup Name="Tax"/>)
        Assert.Equal(2, Export("--invoices", "1"))
        Assert.Contains("The 'Payment Condition' 14 Tage 2% does not exists in Quickbooks as a 'Term'.", output.ToString())

        Company(Terms, <ItemSalesTaxGroup Name="Tax"/>)
        ' Invoice 2 has no AddressAccount in this test's fresh database, so it fails validation
        ' even though every term exists.
        Assert.Equal(2, Export("--invoices", "2"))
        Assert.Contains(New ValidationException(e_ValidationError.AddressAccountMissing).Message, output.ToString())

        ' The company file does not exist, which stands for QuickBooks not running. The final
        ' check confirms that none of the three failed exports added a customer to the first file.
        Environment.SetEnvironmentVariable("QBFC_COMPANY_FILE", file & ".missing")
        Assert.Equal(2, Export("--invoices", "1"))
        Assert.Contains("Please make shure that quickbooks is running.", output.ToString())
        Assert.Empty(XElement.Load(file).<Customer>)
    End Sub

End Class
