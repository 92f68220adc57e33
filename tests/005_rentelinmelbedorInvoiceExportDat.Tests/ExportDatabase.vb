Imports System.IO
Imports rentelin.Framework.Data

''' <summary>
''' For the invoice export tests: a fresh database from the schema holding invoice 1 (one item of
''' 500 net, VAT 19 %), its payment 1, purchase invoice 1 (50 net), and invoice 2 without address
''' account and custom number; and a run of "melbedor export" with a plug-in, from melbedor's start.
''' </summary>
Module ExportDatabase

    ''' <summary>
    ''' Points DataService's shared connection settings at a new temporary database file, builds the
    ''' schema from Schema.sql in the test output folder, loads the fixed rows and returns a new
    ''' empty export folder; every later DataService call in the process uses this database until
    ''' the settings change again.
    ''' </summary>
    Function Create() As String
        DataService.ConnectionSettings = New ConnectionSettings("localhost", Path.GetTempFileName(), "", "", 0)
        DataService.ExecuteNonQuery(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Schema.sql")))
        ' Item row 1 holds 250 and 2, giving the 500 net; at the factor 0.19 that is 595 gross,
        ' which payment 1 pays in full; purchase item 4 × 12.5 is 50 net, 59.50 gross.
        DataService.ExecuteNonQuery("INSERT INTO Company VALUES (1, 'Verleih', 'BV');" &
            "INSERT INTO PaymentCondition VALUES (1, '14 Tage 2%', 14, 2, 30, 0);" &
            "INSERT INTO Address (IdAddress, Number, Company, Vendornumber, VatId) VALUES (1, 'A-1', 'Verleih', NULL, NULL), (2, 'A-2', 'Kabel AG', '70002', 'DE987');" &
            "INSERT INTO [User] VALUES (1, 1, 'lars', 'Lager', 'Lars');" &
            "INSERT INTO VatType VALUES (1, 'Tax');" &
            "INSERT INTO VatArea2VatType VALUES (1, 1, 1, 1, 'MwSt', 0.19);" &
            "INSERT INTO InvoiceAccount VALUES (1, 'Erlöse', '8400', 1), (2, 'Einkauf', '3400', 2);" &
            "INSERT INTO VatType2InvoiceAccount VALUES (1, 1, 1, '1776'), (2, 1, 2, '1576');" &
            "INSERT INTO Project VALUES (1, 'P-1', 'Fest', '2024-06-01 00:00:00', '2024-06-03 00:00:00');" &
            "INSERT INTO Job VALUES (1, 1, 'J-1', 'Aufbau', NULL, NULL, '2024-06-01 08:00:00', '2024-06-03 18:00:00');" &
            "INSERT INTO Invoice (IdInvoice, Number, CustomNumber, Caption, IdInvoiceType, InvoiceDate, InvoiceSum, VatFactor, IdVatType, IdPaymentCondition, IdAddress, AddressAccount, VatId, IdCompany, IdUser, IdStock) VALUES " &
            "(1, 'BV-001', 'RE0001', 'Fest', 1, '2024-06-05 00:00:00', 500, 19, 1, 1, 1, '10001', 'DE123', 1, 1, 0), " &
            "(2, 'BV-002', NULL, 'Fest', 1, '2024-06-06 00:00:00', 100, 19, 1, 1, 1, NULL, 'DE123', 1, 1, 0);" &
            "INSERT INTO InvoiceItem VALUES (1, 1, 'Podest', 1, 1, 0.19, 250, 2, 1, 1, 1, 0, 1), (2, 2, 'Podest', 1, 1, 0.19, 100, 1, 1, 1, 1, 0, 1);" &
            "INSERT INTO InvoicePayment VALUES (1, 1, '1000', '2024-06-10 00:00:00', 595);" &
            "INSERT INTO PurchaseInvoice VALUES (1, 'ER-1', 'E1', 'L-4711', 'Kabel', '2024-06-02 00:00:00', 10, 2, 30, 0, 2, 1);" &
            "INSERT INTO PurchaseInvoiceItem VALUES (1, 1, 'Kabel', 4, 12.5, 2, 1, 1);")
        ' The folder is created empty so failing tests can assert that nothing was written to it.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>
    ''' Runs melbedor's entry point as "export &lt;plug-in assembly path&gt; &lt;args&gt;", so the
    ''' first of args is the export folder and the rest are options; the plug-in is the assembly
    ''' holding exporterType, and the result is the program's exit code, 0 on success and 2 in the
    ''' failing cases here.
    ''' </summary>
    Function Export(ByVal exporterType As Type, ByVal ParamArray args() As String) As Integer
        ' Global. anchors the name at the root namespace, so melbedor cannot resolve to a nested
        ' namespace of the same name.
        Return Global.melbedor.Program.Main(New String() {"export", exporterType.Assembly.Location}.Concat(args).ToArray())
    End Function

End Module
