Imports System.IO
Imports System.Xml
Imports rentelin.Framework.Data
Imports rentelin.melbedor.InvoiceExport
Imports rentelin.melbedor.InvoiceExport.Zenvato
Imports Xunit

''' <summary>
''' The Zenvato export through "melbedor export", against the accounting program's stand-in
''' (stubs/VellaVan, reached through stubs/ComShim): a company "Sample Company Inc" with the
''' accounts, the employee and the sales tax code of ExportDatabase's invoices, and no customer.
''' </summary>
Public Class ZenvatoExportTests

    ''' <summary>
    ''' Builds a company folder under a new random root with one account record per argument, plus
    ''' the employee and sales tax code the invoices use, sets the companies environment variable to
    ''' that root, and gives address 1 the debtor number, first name and payment condition a
    ''' customer import needs; returns the company folder. The environment variable is process-wide,
    ''' so each call replaces the root set by the one before.
    ''' </summary>
    Private Function Company(ByVal ParamArray accounts() As String) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim companyFolder As String = Path.Combine(folder, "Sample Company Inc")
        Directory.CreateDirectory(companyFolder)
        ' Only account 10200 gets Type 1, which the export takes as the receivables account; a
        ' chart without it ends in the missing receivables message.
        File.WriteAllText(Path.Combine(companyFolder, "PAW_Accounts.xml"), "<PAW_Accounts>" & String.Concat(accounts.Select(Function(a) "<PAW_Account><ID>" & a & "</ID><Type>" & If(a = "10200", 1, 0) & "</Type></PAW_Account>")) & "</PAW_Accounts>")
        File.WriteAllText(Path.Combine(companyFolder, "PAW_Employees.xml"), "<PAW_Employees><PAW_Employee><ID>Lager</ID></PAW_Employee></PAW_Employees>")
        File.WriteAllText(Path.Combine(companyFolder, "PAW_Sales_Taxes.xml"), "<PAW_Sales_Taxes><PAW_Sales_Tax><ID>Tax</ID></PAW_Sales_Tax></PAW_Sales_Taxes>")
        Environment.SetEnvironmentVariable("VELLAVAN_COMPANIES", folder)
        ' Debtornumber 10001 matches invoice 1's AddressAccount, and payment condition 1 (14
        ' discount days, 30 due days) gives the customer Due_Days 30 and Discount_Days 14.
        DataService.ExecuteNonQuery("UPDATE Address SET Debtornumber = '10001', Firstname = 'Vera', IdPaymentCondition = 1 WHERE IdAddress = 1")
        Return companyFolder
    End Function

    ''' <summary>
    ''' Loads the list file the accounting program wrote, such as PAW_Invoices.xml, and returns the
    ''' root's children, one node per record.
    ''' </summary>
    Private Function Records(ByVal companyFolder As String, ByVal list As String) As XmlNodeList
        Dim document As New XmlDocument()
        document.Load(Path.Combine(companyFolder, list & ".xml"))
        Return document.DocumentElement.ChildNodes
    End Function

    <Fact>
    Public Sub ExportImportsTheMissingCustomerThenEachInvoiceAndThePayment()
        Dim folder As String = ExportDatabase.Create()
        ' Adds invoice 3 (200 × 1 net) and a second payment of 100 on invoice 1; that payment is
        ' not requested, so only one receipt may appear.
        DataService.ExecuteNonQuery("INSERT INTO Invoice (IdInvoice, Number, CustomNumber, Caption, IdInvoiceType, InvoiceDate, InvoiceSum, VatFactor, IdVatType, IdPaymentCondition, IdAddress, AddressAccount, IdUser) VALUES (3, 'BV-003', 'RE0003', 'Fest', 1, '2024-06-07 00:00:00', 200, 19, 1, 1, 1, '10001', 1);" &
            "INSERT INTO InvoiceItem VALUES (3, 3, 'Traverse', 1, 1, 0.19, 200, 1, 1, 1, 1, 0, 1);" &
            "INSERT INTO InvoicePayment VALUES (2, 1, '1000', '2024-06-20 00:00:00', 100)")
        ' 1000 is payment 1's cash account, 10200 the receivables account and 1776 the invoices'
        ' account.
        Dim companyFolder As String = Company("1000", "10200", "1776")

        ' Ids are passed comma separated.
        Assert.Equal(0, ExportDatabase.Export(GetType(Exporter), folder, "--invoices", "1,3", "--payments", "1"))

        Dim customer As XmlNode = Records(companyFolder, "PAW_Customers").Item(0)
        ' The company holds no customer at the start, so the export creates this one from address
        ' 1 before importing the invoices.
        Assert.Equal("10001|Verleih|Vera|30|14", customer("ID").InnerText & "|" & customer("Name").InnerText & "|" & customer("ContactName").InnerText.Trim() & "|" & customer("Due_Days").InnerText & "|" & customer("Discount_Days").InnerText)
        Dim invoices As XmlNodeList = Records(companyFolder, "PAW_Invoices")
        Assert.Equal(2, invoices.Count)
        ' The sales line amount is the net 250 × 2 = 500, negative, not the 595 gross.
        Assert.Equal("BV-001|10200|1776|-500", invoices(0)("Invoice_Number").InnerText & "|" & invoices(0)("Accounts_Receivable_Account").InnerText & "|" & invoices(0).SelectSingleNode("SalesLines/SalesLine/GL_Account").InnerText & "|" & invoices(0).SelectSingleNode("SalesLines/SalesLine/Amount").InnerText)
        Assert.Equal("BV-003", invoices(1)("Invoice_Number").InnerText)
        Assert.Equal(1, Records(companyFolder, "PAW_Receipts").Count)
        Dim receipt As XmlNode = Records(companyFolder, "PAW_Receipts").Item(0)
        ' The receipt points at the invoice's Number, not its CustomNumber.
        Assert.Equal("10001|1000|BV-001", receipt("Customer_ID").InnerText & "|" & receipt("Cash_Account").InnerText & "|" & receipt.SelectSingleNode("Distributions/Distribution/InvoicePaid").InnerText)
    End Sub

    <Fact>
    Public Sub AccountMissingInTheCompanyStopsTheExportBeforeAnyImport()
        Dim folder As String = ExportDatabase.Create()
        ' Without 1000 the payment's cash account is missing, so validation stops the run before
        ' anything reaches the company: no customer file and nothing in the export folder.
        Dim companyFolder As String = Company("10200", "1776")
        Dim output As New StringWriter()
        Console.SetOut(output)

        Assert.Equal(2, ExportDatabase.Export(GetType(Exporter), folder, "--invoices", "1", "--payments", "1"))

        Assert.Contains("The account 1000 does not exists in Zenvato.", output.ToString())
        Assert.False(File.Exists(Path.Combine(companyFolder, "PAW_Customers.xml")))
        Assert.Empty(Directory.GetFiles(folder))
    End Sub

    <Fact>
    Public Sub InvoiceImportedBeforeIsPassedOverAndTheExportGoesOn()
        Dim folder As String = ExportDatabase.Create()
        Dim companyFolder As String = Company("1000", "10200", "1776")
        Assert.Equal(0, ExportDatabase.Export(GetType(Exporter), folder, "--invoices", "1"))

        ' The second run meets invoice 1 already in the company from the first run, passes over it
        ' and still imports the payment, ending with exit code 0.
        Assert.Equal(0, ExportDatabase.Export(GetType(Exporter), folder, "--invoices", "1", "--payments", "1"))

        Assert.Equal(1, Records(companyFolder, "PAW_Invoices").Count)
        Assert.Equal(1, Records(companyFolder, "PAW_Receipts").Count)
    End Sub

    <Fact>
    Public Sub CompanyTheAccountingProgramCannotOpenEndsInTheExportersMessage()
        Dim folder As String = ExportDatabase.Create()
        ' The root now points at the empty export folder, which holds no company to open.
        Environment.SetEnvironmentVariable("VELLAVAN_COMPANIES", folder)
        Dim output As New StringWriter()
        Console.SetOut(output)

        Assert.Equal(2, ExportDatabase.Export(GetType(Exporter), folder, "--invoices", "1"))

        Assert.Contains("Zenvato konnte nicht gestartet werden.", output.ToString())
    End Sub

    <Fact>
    Public Sub LoginGoesToTheCompanyOfTheSettings()
        Dim folder As String = ExportDatabase.Create()
        Dim sampleFolder As String = Company("1000", "10200", "1776")
        Dim companyFolder As String = Path.Combine(Path.GetDirectoryName(sampleFolder), "Halle Nord")
        ' After the rename the default company no longer exists, so the invoice can only land
        ' through the Company setting.
        Directory.Move(sampleFolder, companyFolder)

        Assert.Equal(0, ExportDatabase.Export(GetType(Exporter), folder, "--invoices", "1", "--set", "Company=Halle Nord"))

        Assert.Equal(1, Records(companyFolder, "PAW_Invoices").Count)
    End Sub

    <Fact>
    Public Sub DatesAreMonthDayYearWhateverTheCulture()
        Dim folder As String = ExportDatabase.Create()
        Dim companyFolder As String = Company("1000", "10200", "1776")
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' A day-first culture would flip the dates; the expected text is M/d/yy, with Date_Due 30
        ' days and Discount_Date 14 days after the invoice date from payment condition 1. Finally
        ' restores the thread's culture for later tests.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Assert.Equal(0, ExportDatabase.Export(GetType(Exporter), folder, "--invoices", "1"))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try

        Dim invoice As XmlNode = Records(companyFolder, "PAW_Invoices").Item(0)
        Assert.Equal("6/5/24|7/5/24|6/19/24", invoice("Date").InnerText & "|" & invoice("Date_Due").InnerText & "|" & invoice("Discount_Date").InnerText)
    End Sub

    <Fact>
    Public Sub InvoiceWithoutItemsEndsInItsMessage()
        Dim folder As String = ExportDatabase.Create()
        ' Invoice 1 keeps its header but loses its only item.
        DataService.ExecuteNonQuery("DELETE FROM InvoiceItem WHERE IdInvoice = 1")
        Company("1000", "10200", "1776")
        Dim output As New StringWriter()
        Console.SetOut(output)

        Assert.Equal(2, ExportDatabase.Export(GetType(Exporter), folder, "--invoices", "1"))

        Assert.Contains("An invoice has no invoice items.", output.ToString())
    End Sub

    <Fact>
    Public Sub EmptyChartOfAccountsEndsInTheMissingReceivablesMessage()
        Dim folder As String = ExportDatabase.Create()
        ' No arguments gives an empty chart, so no account has Type 1.
        Company()
        Dim output As New StringWriter()
        Console.SetOut(output)

        Assert.Equal(2, ExportDatabase.Export(GetType(Exporter), folder, "--invoices", "1"))

        Assert.Contains("No 'Accounts Receivable Account' found in Zenvato.", output.ToString())
    End Sub

    <Fact>
    Public Sub AfterTheAccountingProgramShutsDownTheNextValidationLogsInAgain()
        ExportDatabase.Create()
        Dim companyFolder As String = Company("1000", "10200", "1776")
        Dim exporter As New Exporter()
        ' Prepared for invoice 1 and no payments; the first Validate logs into the company.
        exporter.Initialise(New Integer() {1}, New Integer() {}, 19D, False, Path.GetTempPath())
        exporter.Validate()

        ' The shared application is shut down and the company folder deleted, so the second
        ' Validate has to log in again and, finding no company, fails with ValidationException.
        VellaVanServer.CompanyApplication.Shutdown()
        Directory.Delete(companyFolder, True)

        Assert.Throws(Of ValidationException)(Sub() exporter.Validate())
    End Sub

End Class
