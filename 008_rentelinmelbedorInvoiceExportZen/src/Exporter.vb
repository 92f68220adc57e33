' Sends selected invoices and invoice payments to the Zenvato accounting application through the
' VellaVan import and export objects. Validate logs in, pulls customer, account, employee and
' sales tax lists and the receivables account out of Zenvato into arrays, checks every selected
' invoice against them, and imports any customers it finds missing. Export first calls Validate,
' then builds invoice and receipt XML from database rows through ZenvatoRecord, writes it under
' Path and hands each file to a Zenvato importer. The login, the fetched lists and the queued
' customer XML are instance fields shared across these steps, and some of them stay cached between
' runs.
Imports System.Text
Imports System.IO
Imports System.Xml
Imports System.Runtime.InteropServices
Imports rentelin.melbedor.ObjectModel
Imports VellaVan
Imports rentelin.Framework.Data
Imports rentelin.melbedor.Settings
Imports rentelin.melbedor.InvoiceExport


Public Class Exporter
    Inherits ExporterBase

    ''' <summary>
    ''' Nothing until InitZenvato logs in, and set back to Nothing by Application_OnShutdown. Every
    ''' importer and exporter in this class is created from it.
    ''' </summary>
    Dim WithEvents Application As VellaVan.Application
    Dim strOutputFileName As String = ""
    ''' <summary>
    ''' Set by CheckAddressExist when a customer is queued. Validate clears it before importing, and
    ''' Export clears it again at the end.
    ''' </summary>
    Private blnNewAddresses As Boolean = False
    ''' <summary>
    ''' Holds the PAW_Customers document for queued customers. CheckAddressExist writes the opening
    ''' tag only while this is empty. Validate adds the closing tag, imports the document and
    ''' empties it.
    ''' </summary>
    Private strAddressesXML As String = ""
    ''' <summary>
    ''' Always keeps one spare slot at the end: an ID is written into the last slot and the array
    ''' then grows by one. After queueing addresses 7 and 9 it holds {7, 9, 0}. The trailing 0 never
    ''' causes a false match because CheckAddressExist returns early for IdAddress 0.
    ''' </summary>
    Private intImportedAddresses(0) As Integer

    ''' <summary>
    ''' Each array holds the lines of one delimited export from Zenvato, one value per line. Nothing
    ''' means not fetched yet, which makes Validate fetch it. An export with no lines also leaves
    ''' Nothing here.
    ''' </summary>
    Private oZenvatoAddresses() As String
    Private oZenvatoAccounts() As String
    Private oZenvatoEmployees() As String
    Private oZenvatoSalesTaxes() As String

    Private FieldArray() As String
    ''' <summary>
    ''' Shared by all the Get methods, and each one replaces it with a new exporter before use.
    ''' </summary>
    Private eExporter As VellaVan.Export

    ''' <summary>
    ''' Runs in a fixed order: log in, load the Zenvato lookup lists, scan the selected invoices row
    ''' by row, then import the customers queued during the scan. It raises a ValidationException on
    ''' the first problem. The query returns one row per invoice item and payment combination, so
    ''' one invoice can span several rows.
    ''' </summary>
    Public Overrides Sub Validate()
        Dim strSQL As String

        ' The two queries differ only in where VatAccount comes from. With VAT per invoice item it
        ' is looked up per item type through VatType2InvoiceAccount2InvoiceItemType; otherwise it
        ' comes from VatType2InvoiceAccount alone.
        If Session.PrgSet.blnVatOnInvoiceItem Then
            strSQL = "select" & Environment.NewLine
            strSQL &= vbTab & "ISNULL(Invoice.IdAddress, 0) as IdAddress, Address.Debtornumber, Invoice.IdInvoice, VatType2InvoiceAccount2InvoiceItemType.VatAccount, InvoicePayment.CashAccount, " & Environment.NewLine
            strSQL &= vbTab & "InvoiceSum," & Environment.NewLine
            strSQL &= vbTab & "AddressAccount," & Environment.NewLine
            strSQL &= vbTab & "(SELECT COUNT(IdInvoiceItem) FROM InvoiceItem ii WHERE ii.IdInvoice=Invoice.IdInvoice) AS InvoiceItemCount," & Environment.NewLine
            strSQL &= vbTab & "Invoice.CustomNumber," & Environment.NewLine
            strSQL &= vbTab & "(SELECT 'True' WHERE EXISTS (SELECT IdInvoiceItem FROM InvoiceItem ii WHERE ii.IdInvoice=Invoice.IdInvoice AND (ii.IdInvoiceAccount=0 OR ii.IdInvoiceAccount IS NULL))) AS MissingInvoiceAccount, [User].Surname AS SalesMan, VatType.Caption AS VatCaption " & Environment.NewLine
            strSQL &= " FROM " & Environment.NewLine
            strSQL &= vbTab & "Invoice LEFT OUTER JOIN Address ON Invoice.IdAddress = Address.IdAddress " & Environment.NewLine
            strSQL &= vbTab & "LEFT OUTER JOIN InvoiceItem ON Invoice.IdInvoice = InvoiceItem.IdInvoice " & Environment.NewLine
            strSQL &= vbTab & "LEFT OUTER JOIN VatType2InvoiceAccount ON Invoice.IdVatType = VatType2InvoiceAccount.IdVatType AND VatType2InvoiceAccount.IdInvoiceAccount = InvoiceItem.IdInvoiceAccount " & Environment.NewLine
            strSQL &= vbTab & "LEFT OUTER JOIN VatType2InvoiceAccount2InvoiceItemType ON VatType2InvoiceAccount.IdVatType2InvoiceAccount = VatType2InvoiceAccount2InvoiceItemType.IdVatType2InvoiceAccount AND InvoiceItem.IdInvoiceItemType = VatType2InvoiceAccount2InvoiceItemType.IdInvoiceItemType " & Environment.NewLine
            strSQL &= vbTab & "LEFT OUTER JOIN VatType ON Invoice.IdVatType = VatType.IdVatType " & Environment.NewLine
            strSQL &= vbTab & "LEFT OUTER JOIN InvoicePayment ON Invoice.IdInvoice = InvoicePayment.IdInvoice " & Environment.NewLine
            strSQL &= vbTab & "LEFT OUTER JOIN [User] ON Invoice.IdUser = [User].IdUser  " & Environment.NewLine
            strSQL &= " WHERE " & Environment.NewLine
            ' Rows come from the chosen invoices and also from any invoice that owns one of the
            ' chosen payments, so a payment-only export still validates its invoice.
            strSQL &= vbTab & "Invoice.IdInvoice IN (" & CommaSeparatedString(IdInvoices) & ") OR " & Environment.NewLine
            strSQL &= vbTab & "Invoice.IdInvoice IN (select " & Environment.NewLine
            strSQL &= vbTab & vbTab & "IdInvoice " & Environment.NewLine
            strSQL &= vbTab & "FROM InvoicePayment ip " & Environment.NewLine
            strSQL &= vbTab & "WHERE ip.IdInvoice=Invoice.IdInvoice AND " & Environment.NewLine
            strSQL &= vbTab & "IdInvoicePayment IN (" & CommaSeparatedString(IdInvoicePayments) & "))"
        Else
            strSQL = "select" & Environment.NewLine
            strSQL &= vbTab & "ISNULL(Invoice.IdAddress, 0) as IdAddress, Address.Debtornumber, Invoice.IdInvoice, VatType2InvoiceAccount.VatAccount, InvoicePayment.CashAccount, " & Environment.NewLine
            strSQL &= vbTab & "InvoiceSum," & Environment.NewLine
            strSQL &= vbTab & "AddressAccount," & Environment.NewLine
            strSQL &= vbTab & "(SELECT COUNT(IdInvoiceItem) FROM InvoiceItem ii WHERE ii.IdInvoice=Invoice.IdInvoice) AS InvoiceItemCount," & Environment.NewLine
            strSQL &= vbTab & "Invoice.CustomNumber," & Environment.NewLine
            strSQL &= vbTab & "(SELECT 'True' WHERE EXISTS (SELECT IdInvoiceItem FROM InvoiceItem ii WHERE ii.IdInvoice=Invoice.IdInvoice AND (ii.IdInvoiceAccount=0 OR ii.IdInvoiceAccount IS NULL))) AS MissingInvoiceAccount, [User].Surname AS SalesMan, VatType.Caption AS VatCaption " & Environment.NewLine
            strSQL &= " FROM " & Environment.NewLine
            strSQL &= vbTab & "Invoice LEFT OUTER JOIN Address ON Invoice.IdAddress = Address.IdAddress " & Environment.NewLine
            strSQL &= vbTab & "LEFT OUTER JOIN InvoiceItem ON Invoice.IdInvoice = InvoiceItem.IdInvoice " & Environment.NewLine
            strSQL &= vbTab & "LEFT OUTER JOIN VatType2InvoiceAccount ON Invoice.IdVatType = VatType2InvoiceAccount.IdVatType AND VatType2InvoiceAccount.IdInvoiceAccount = InvoiceItem.IdInvoiceAccount " & Environment.NewLine
            strSQL &= vbTab & "LEFT OUTER JOIN VatType ON Invoice.IdVatType = VatType.IdVatType " & Environment.NewLine
            strSQL &= vbTab & "LEFT OUTER JOIN InvoicePayment ON Invoice.IdInvoice = InvoicePayment.IdInvoice " & Environment.NewLine
            strSQL &= vbTab & "LEFT OUTER JOIN [User] ON Invoice.IdUser = [User].IdUser  " & Environment.NewLine
            strSQL &= " WHERE " & Environment.NewLine
            strSQL &= vbTab & "Invoice.IdInvoice IN (" & CommaSeparatedString(IdInvoices) & ") OR " & Environment.NewLine
            strSQL &= vbTab & "Invoice.IdInvoice IN (select " & Environment.NewLine
            strSQL &= vbTab & vbTab & "IdInvoice " & Environment.NewLine
            strSQL &= vbTab & "FROM InvoicePayment ip " & Environment.NewLine
            strSQL &= vbTab & "WHERE ip.IdInvoice=Invoice.IdInvoice AND " & Environment.NewLine
            strSQL &= vbTab & "IdInvoicePayment IN (" & CommaSeparatedString(IdInvoicePayments) & "))"
        End If

        ' The login is reused across calls. It is made again only when Application is Nothing, for
        ' example after a shutdown event.
        If Application Is Nothing Then InitZenvato()

        ' InitZenvato throws on a failed login, so this check covers a login call that returns
        ' Nothing.
        If Application Is Nothing Then Throw New ValidationException("The credentials entered are not valid. Please try again.")

        ' Each list is fetched only while its array is Nothing. Export resets the address and
        ' account lists, so those are fetched again on the next run. The employee and sales tax
        ' lists stay cached for the life of the instance.
        If oZenvatoAddresses Is Nothing Then GetZenvatoAddresses()
        If oZenvatoAccounts Is Nothing Then GetZenvatoAccounts()
        If oZenvatoEmployees Is Nothing Then GetZenvatoEmployees()
        If oZenvatoSalesTaxes Is Nothing Then GetZenvatoSalesTaxes()
        ' Every ZenvatoRecord in Export is given the receivables account, so the run stops here
        ' when none is found.
        If strZenvatoAccountReceivable.Length = 0 Then GetZenvatoAccountReceivable()
        If strZenvatoAccountReceivable.Length = 0 Then Throw New ValidationException("No 'Accounts Receivable Account' found in Zenvato. Please add one.")

        Dim intInvoice As Integer = 0
        Dim dataReader As IDataReader

        Try
            ' The reader is closed in Finally even when a check throws, so the first failure ends
            ' the scan with its own ValidationException.
            dataReader = DataService.ExecuteReader(strSQL)
            While dataReader.Read
                ' intInvoice holds the IdInvoice of the previous row, so invoice-level checks run
                ' only when the invoice changes. For rows with IdInvoice 5, 5, 8, the header
                ' checks run on rows one and three.
                If intInvoice = 0 OrElse intInvoice <> dataReader("IdInvoice") Then
                    Validate(dataReader)
                    'Adresse -> Debitor
                    CheckAddressExist(dataReader("AddressAccount").ToString, CType(dataReader("IdAddress"), Integer))
                    CheckEmployeeExist(dataReader("SalesMan").ToString)
                    CheckSalesTaxExist(dataReader("VatCaption").ToString)
                End If
                ' This runs on every row, because each item or payment row can carry its own VAT
                ' account and cash account.
                CheckAccountsExist(dataReader("AddressAccount").ToString, dataReader("VatAccount").ToString, dataReader("CashAccount").ToString)

                intInvoice = CInt(dataReader("IdInvoice"))
            End While
        Finally
            dataReader.Close()
        End Try


        ' Customers queued during the checks are imported here, inside Validate, so they exist in
        ' Zenvato before Export imports the invoices that follow.
        If blnNewAddresses Then
            blnNewAddresses = False
            ' The closing tag is added only now, because CheckAddressExist appends customers one
            ' at a time after a single opening tag.
            strAddressesXML &= "</PAW_Customers>"
            ImportAddresses()
            strAddressesXML = ""
        End If

    End Sub

    ''' <summary>
    ''' The queued XML is parsed before saving, so malformed customer XML throws here before
    ''' Zenvato sees it. Each call writes a new GUID-named file in the temp folder.
    ''' </summary>
    Private Sub ImportAddresses()
        Dim eImporter As VellaVan.Import
        Dim oXML As XmlDocument = New XmlDocument()
        ' This temp file is not deleted afterwards, unlike the list files read by
        ' GetArrayFromTextFile.
        Dim strFileName As String = System.IO.Path.GetTempPath & "\" & Guid.NewGuid.ToString & ".xml"

        oXML.LoadXml(strAddressesXML)
        oXML.Save(strFileName)

        ' ClearImportFieldList runs first, so the importer uses only the field indices added
        ' below.
        eImporter = CType(Application.CreateImporter(PeachwIEObj.peachwIEObj_Customer), VellaVan.Import)

        eImporter.ClearImportFieldList()


        eImporter.AddToImportFieldList(0)
        eImporter.AddToImportFieldList(1)
        eImporter.AddToImportFieldList(2)
        eImporter.AddToImportFieldList(3)
        eImporter.AddToImportFieldList(4)
        eImporter.AddToImportFieldList(85)
        eImporter.AddToImportFieldList(86)
        eImporter.AddToImportFieldList(87)
        eImporter.AddToImportFieldList(88)
        eImporter.AddToImportFieldList(213)
        eImporter.AddToImportFieldList(99)
        eImporter.AddToImportFieldList(100)
        eImporter.AddToImportFieldList(101)

        ' Any failure from Import propagates out of Validate and stops the export.
        eImporter.SetFilename(strFileName)
        eImporter.SetFileType(PeachwIEFileType.peachwImpExpFileTypeXML)
        eImporter.Import()

    End Sub


    ''' <summary>
    ''' Imports one invoice file written by Export. A COMException does not leave this method: a
    ''' duplicate reference message is ignored silently, any other message is shown in a message
    ''' box, and Export then goes on with the next invoice file. Exceptions of other types still
    ''' propagate.
    ''' </summary>
    Private Sub ImportInvoices(ByVal strFileName As String)
        Dim eImporter As VellaVan.Import
        eImporter = CType(Application.CreateImporter(PeachwIEObj.peachwIEObj_SalesInvoice), VellaVan.Import)

        eImporter.ClearImportFieldList()
        eImporter.SetWarnBeforeImportingDuplicates(0)
        eImporter.AddToImportFieldList(0)
        eImporter.AddToImportFieldList(2)
        eImporter.AddToImportFieldList(15)
        eImporter.AddToImportFieldList(3)
        eImporter.AddToImportFieldList(8)
        eImporter.AddToImportFieldList(9)
        eImporter.AddToImportFieldList(11)
        eImporter.AddToImportFieldList(13)
        eImporter.AddToImportFieldList(25)
        eImporter.AddToImportFieldList(18)
        eImporter.AddToImportFieldList(19)
        eImporter.AddToImportFieldList(20)
        eImporter.AddToImportFieldList(21)
        eImporter.AddToImportFieldList(22)
        eImporter.AddToImportFieldList(23)
        eImporter.AddToImportFieldList(24)

        eImporter.AddToImportFieldList(32)
        eImporter.AddToImportFieldList(35)

        eImporter.AddToImportFieldList(33)

        eImporter.AddToImportFieldList(58)
        eImporter.AddToImportFieldList(36)
        eImporter.AddToImportFieldList(38)
        eImporter.AddToImportFieldList(39)
        eImporter.AddToImportFieldList(40)
        eImporter.AddToImportFieldList(41)
        eImporter.AddToImportFieldList(42)


        eImporter.SetFilename(strFileName)
        eImporter.SetFileType(PeachwIEFileType.peachwImpExpFileTypeXML)

        Try
            eImporter.Import()
        Catch comEx As COMException
            ' The message counts as a duplicate reference only when both phrases appear in it.
            If comEx.Message.IndexOf("WARNING! The reference number") > -1 AndAlso comEx.Message.IndexOf("has already been used") > -1 Then

            Else
                MsgBox(comEx.Message)
            End If

            ' Die Warnung sollte eigentlich abgestellt sein, tut sie aber nicht - und da es irgentwie alles funktioniert, muss 
            ' man den Corba umgehen - der hasst Fehlermeldungen.

            'Darum weiter machen
        End Try

    End Sub


    ''' <summary>
    ''' Imports the whole receipts file written by Export in one call. There is no handler here, so
    ''' any error from Import ends Export.
    ''' </summary>
    Private Sub ImportInvoicePayments(ByVal strFileName As String)
        Dim eImporter As VellaVan.Import
        eImporter = CType(Application.CreateImporter(PeachwIEObj.peachwIEObj_PaymentReceipt), VellaVan.Import)

        eImporter.ClearImportFieldList()

        eImporter.SetWarnBeforeImportingDuplicates(0)
        eImporter.AddToImportFieldList(1)
        eImporter.AddToImportFieldList(3)
        eImporter.AddToImportFieldList(4)
        eImporter.AddToImportFieldList(5)
        eImporter.AddToImportFieldList(6)
        eImporter.AddToImportFieldList(7)
        eImporter.AddToImportFieldList(9)
        eImporter.AddToImportFieldList(10)
        eImporter.AddToImportFieldList(12)
        eImporter.AddToImportFieldList(13)
        eImporter.AddToImportFieldList(8)
        eImporter.AddToImportFieldList(9)
        eImporter.AddToImportFieldList(15)
        eImporter.AddToImportFieldList(16)
        eImporter.AddToImportFieldList(24)
        eImporter.SetFilename(strFileName)
        eImporter.SetFileType(PeachwIEFileType.peachwImpExpFileTypeXML)
        eImporter.Import()
    End Sub


    ''' <summary>
    ''' Checks the header columns of one row from the Validate query and throws on the first
    ''' failure. The order of the checks decides which message the user sees: an invoice with a zero
    ''' sum and no items reports the missing sum.
    ''' </summary>
    Public Overloads Sub Validate(ByVal dataReader As IDataReader)
        If CType(dataReader("InvoiceSum"), Decimal) = 0 Then Throw New ValidationException(e_ValidationError.MissingInvoiceSum)

        If dataReader("AddressAccount") Is DBNull.Value Then Throw New ValidationException(e_ValidationError.MissingAddressAccount)

        If CType(dataReader("InvoiceItemCount"), Integer) = 0 Then Throw New ValidationException(e_ValidationError.NoInvoiceItem)

        ' A custom number is required only when UseCustomNumber is set, and both NULL and an empty
        ' string fail.
        If UseCustomNumber Then
            If dataReader("CustomNumber") Is DBNull.Value OrElse Len(CType(dataReader("CustomNumber"), String)) = 0 Then Throw New ValidationException(e_ValidationError.MissingCustomNumber)
        End If

        ' The subquery yields 'True' when at least one item has IdInvoiceAccount 0 or NULL, and
        ' NULL otherwise. Any non-null value therefore means an item has no account.
        If Not dataReader("MissingInvoiceAccount") Is DBNull.Value Then Throw New ValidationException(e_ValidationError.MissingInvoiceAccount)

        ' The query wraps IdAddress in ISNULL(..., 0), so an invoice without an address arrives
        ' here as 0.
        If CType(dataReader("idAddress"), Integer) = 0 Then Throw New ValidationException("No Address selected.")

        If dataReader("DebtorNumber") Is DBNull.Value Then Throw New ValidationException("There is no Debitor´s I.D. in the selected Address.")

    End Sub


    ''' <summary>
    ''' Checks that the VAT account and cash account of one row are among the account IDs exported
    ''' from Zenvato. A NULL column reaches here as an empty string through DBNull.ToString and is
    ''' skipped, so rows whose LEFT JOINs found nothing pass.
    ''' </summary>
    Private Sub CheckAccountsExist(ByVal strAddressAccount As String, ByVal strVatAccount As String, ByVal strCashAccount As String)
        Dim strError As String = "The account {0} does not exists in Zenvato. Please add the account manually."

        If strVatAccount.Length > 0 Then
            ' StringExistsInArray compares exactly and case-sensitively, so '1000' and '1000 '
            ' count as different accounts.
            If Not StringExistsInArray(strVatAccount, oZenvatoAccounts) Then
                Throw New ValidationException(String.Format(strError, strVatAccount))
            End If
        End If

        If strCashAccount.Length > 0 Then
            If Not StringExistsInArray(strCashAccount, oZenvatoAccounts) Then
                Throw New ValidationException(String.Format(strError, strCashAccount))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same check for the invoice user's surname against the employee list. An invoice without a
    ''' user passes.
    ''' </summary>
    Private Sub CheckEmployeeExist(ByVal strSalesMan As String)
        Dim strError As String = "The Employee {0} does not exists in Zenvato. Please add the Employee manually."

        If strSalesMan.Length > 0 Then
            If Not StringExistsInArray(strSalesMan, oZenvatoEmployees) Then
                Throw New ValidationException(String.Format(strError, strSalesMan))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same check for the VAT type caption against the sales tax list.
    ''' </summary>
    Private Sub CheckSalesTaxExist(ByVal strVatCaption As String)
        Dim strError As String = "The Sales Tax Code {0} does not exists in Zenvato. Please add the Sales Tax Code manually."

        If strVatCaption.Length > 0 Then
            If Not StringExistsInArray(strVatCaption, oZenvatoSalesTaxes) Then
                Throw New ValidationException(String.Format(strError, strVatCaption))
            End If
        End If
    End Sub


    ''' <summary>
    ''' Queues a customer record for an address whose AddressAccount is not in Zenvato. Nothing is
    ''' queued when the account is empty, the address ID is 0, or the address has no Debtornumber.
    ''' </summary>
    Private Sub CheckAddressExist(ByVal strAddressAccount As String, ByVal intIdAddress As Integer)
        If strAddressAccount.Length = 0 OrElse intIdAddress = 0 Then Exit Sub

        ' An address is queued for creation only when its AddressAccount is not among the customer
        ' IDs exported from Zenvato and it has not been queued already.
        If Not StringExistsInArray(strAddressAccount, oZenvatoAddresses) AndAlso Not IntegerExistsInArray(intIdAddress, intImportedAddresses) Then
            ' The address is loaded only for a candidate. Its Debtornumber becomes the customer ID
            ' in the XML, while the lookup above compared AddressAccount.
            Dim oAddress As New ObjectModel.Address(intIdAddress)
            ' Returning here leaves the address out of intImportedAddresses, so a later row for
            ' the same address loads it again.
            If oAddress.Debtornumber.Length = 0 Then Exit Sub

            intImportedAddresses(intImportedAddresses.Length - 1) = intIdAddress
            ReDim Preserve intImportedAddresses(intImportedAddresses.Length)

            Dim oSB As New StringBuilder()
            ' Validate imports only when this flag is set.
            blnNewAddresses = True


            ' Only the first queued customer gets the root element. Validate adds the closing tag
            ' before the import.
            If strAddressesXML.Length = 0 Then
                oSB.Append("<PAW_Customers xmlns:paw=""urn:schemas-zenvato-com/paw8.02-datatypes"" xmlns:xsi=""http://www.w3.org/2000/10/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2000/10/XMLSchema-datatypes"">")
                oSB.Append(Environment.NewLine)
            End If


            oSB.Append("<PAW_Customer xsi:type=""paw:customer"">")
            oSB.Append(Environment.NewLine)

            oSB.Append("<ID xsi:type=""paw:id"">")
            oSB.Append(oAddress.Debtornumber)
            oSB.Append("</ID>")
            oSB.Append(Environment.NewLine)

            ' Free-text values are wrapped in CDATA, so characters such as & and < need no
            ' escaping. The name is the company when one is set; otherwise it is FirstName and
            ' Surname joined by a space.
            oSB.Append("<Name><![CDATA[")
            If oAddress.Company.Length = 0 Then
                oSB.Append(oAddress.FirstName)
                oSB.Append(" ")
                oSB.Append(oAddress.Surname)
            Else
                oSB.Append(oAddress.Company)
            End If
            oSB.Append("]]></Name>")
            oSB.Append(Environment.NewLine)

            oSB.Append("<isProspect>FALSE</isProspect>")
            oSB.Append("<isInactive>FALSE</isInactive>")

            oSB.Append("<ContactName><![CDATA[")
            oSB.Append(oAddress.FirstName)
            oSB.Append(" ")
            oSB.Append(oAddress.Surname)
            oSB.Append("]]></ContactName>")
            oSB.Append(Environment.NewLine)

            oSB.Append("<PhoneNumbers>")
            oSB.Append(Environment.NewLine)
            oSB.Append("<PhoneNumber Key=""1""><![CDATA[")
            oSB.Append(oAddress.PhoneCompany)
            oSB.Append("]]></PhoneNumber>")
            oSB.Append(Environment.NewLine)
            oSB.Append("<PhoneNumber Key=""2""><![CDATA[")
            oSB.Append(oAddress.PhoneMobile)
            oSB.Append("]]></PhoneNumber>")
            oSB.Append(Environment.NewLine)
            oSB.Append("</PhoneNumbers>")
            oSB.Append(Environment.NewLine)

            oSB.Append("<FaxNumber><![CDATA[")
            oSB.Append(oAddress.Fax)
            oSB.Append("]]></FaxNumber>")
            oSB.Append(Environment.NewLine)

            oSB.Append("<EMail_Address><![CDATA[")
            oSB.Append(oAddress.EMail)
            oSB.Append("]]></EMail_Address>")
            oSB.Append(Environment.NewLine)

            oSB.Append("<Web_Address><![CDATA[")
            oSB.Append(oAddress.WWWAdress)
            oSB.Append("]]></Web_Address>")
            oSB.Append(Environment.NewLine)

            ' The three payment condition values fall back to 0 when the address has no payment
            ' condition. NextDays fills Due_Days, FirstDays fills Discount_Days and FirstPercent
            ' fills Discount_Percent.
            oSB.Append("<Due_Days>")
            If Not oAddress.PaymentConditionByIdPaymentCondition Is Nothing Then
                oSB.Append(oAddress.PaymentConditionByIdPaymentCondition.NextDays)
            Else
                oSB.Append(0)
            End If
            oSB.Append("</Due_Days>")
            oSB.Append(Environment.NewLine)


            oSB.Append("<Discount_Days>")
            If Not oAddress.PaymentConditionByIdPaymentCondition Is Nothing Then
                oSB.Append(oAddress.PaymentConditionByIdPaymentCondition.FirstDays)
            Else
                oSB.Append(0)
            End If
            oSB.Append("</Discount_Days>")
            oSB.Append(Environment.NewLine)


            oSB.Append("<Discount_Percent>")
            If Not oAddress.PaymentConditionByIdPaymentCondition Is Nothing Then
                oSB.Append(oAddress.PaymentConditionByIdPaymentCondition.FirstPercent)
            Else
                oSB.Append(0)
            End If
            oSB.Append("</Discount_Percent>")
            oSB.Append(Environment.NewLine)

            oSB.Append("</PAW_Customer>")
            oSB.Append(Environment.NewLine)

            ' The element is only added to the shared document. Nothing is sent until Validate
            ' finishes its scan.
            strAddressesXML &= oSB.ToString
        End If

    End Sub

    ''' <summary>
    ''' Clearing the reference makes the next Validate log in again through InitZenvato.
    ''' </summary>
    Private Sub Application_OnShutdown() Handles Application.OnShutdown
        Application = Nothing
    End Sub

    ''' <summary>
    ''' Paths of the temporary delimited files. GetArrayFromTextFile deletes each one after reading
    ''' it.
    ''' </summary>
    Private strAddressesFileName As String = ""
    Private strAccountsFileName As String = ""
    Private strEmployeeFileName As String = ""
    Private strSalesTaxesFileName As String = ""

    ''' <summary>
    ''' Exports one field of every customer to a new temp CSV and loads its lines into
    ''' oZenvatoAddresses. CheckAddressExist compares AddressAccount against these lines.
    ''' </summary>
    Private Sub GetZenvatoAddresses()
        strAddressesFileName = System.IO.Path.GetTempPath & "\" & Guid.NewGuid.ToString & ".csv"

        eExporter = CType(Application.CreateExporter(PeachwIEObj.peachwIEObj_Customer), VellaVan.Export)
        eExporter.ClearExportFieldList()
        'Zenvato Id (= Debitor number)
        eExporter.AddToExportFieldList(0)
        eExporter.SetFilename(strAddressesFileName)
        eExporter.SetFileType(PeachwIEFileType.peachwImpExpFileTypeDelimited)
        eExporter.Export()

        oZenvatoAddresses = GetArrayFromTextFile(strAddressesFileName)
    End Sub

    Private Sub GetZenvatoInvoices()
        ' Exports the IDs of all available Invoices. Currently Not used...
        Dim strFileName As String
        strFileName = System.IO.Path.GetTempPath & "\" & Guid.NewGuid.ToString & ".xml"

        eExporter = CType(Application.CreateExporter(PeachwIEObj.peachwIEObj_SalesInvoice), VellaVan.Export)
        eExporter.ClearExportFieldList()
        eExporter.AddToExportFieldList(15)
        eExporter.SetFilename(strAddressesFileName)
        eExporter.SetFileType(PeachwIEFileType.peachwImpExpFileTypeXML)
        eExporter.Export()
    End Sub

    ''' <summary>
    ''' Same flow as GetZenvatoAddresses, for the chart of accounts. The lines feed
    ''' CheckAccountsExist.
    ''' </summary>
    Private Sub GetZenvatoAccounts()
        strAccountsFileName = System.IO.Path.GetTempPath & "\" & Guid.NewGuid.ToString & ".csv"

        eExporter = CType(Application.CreateExporter(PeachwIEObj.peachwIEObj_ChartOfAccounts), VellaVan.Export)

        eExporter.ClearExportFieldList()
        eExporter.AddToExportFieldList(0)
        eExporter.SetFilename(strAccountsFileName)
        eExporter.SetFileType(PeachwIEFileType.peachwImpExpFileTypeDelimited)
        eExporter.Export()

        oZenvatoAccounts = GetArrayFromTextFile(strAccountsFileName)

    End Sub

    ''' <summary>
    ''' Empty until GetZenvatoAccountReceivable finds an account. Once set, it is kept for the life
    ''' of the instance and passed to every ZenvatoRecord.
    ''' </summary>
    Private strZenvatoAccountReceivable As String = ""
    ''' <summary>
    ''' Exports three fields of every account as delimited lines and takes the text before the first
    ''' comma of a matching line.
    ''' </summary>
    Private Sub GetZenvatoAccountReceivable()
        Dim strFileName As String = System.IO.Path.GetTempPath & "\" & Guid.NewGuid.ToString & ".csv"

        eExporter = CType(Application.CreateExporter(PeachwIEObj.peachwIEObj_ChartOfAccounts), VellaVan.Export)

        eExporter.ClearExportFieldList()
        eExporter.AddToExportFieldList(0)
        eExporter.AddToExportFieldList(2)
        eExporter.AddToExportFieldList(1)
        eExporter.SetFilename(strFileName)
        eExporter.SetFileType(PeachwIEFileType.peachwImpExpFileTypeDelimited)
        eExporter.Export()

        Dim oAccounts() As String = GetArrayFromTextFile(strFileName)
        ' An export with no lines returns Nothing and leaves the field empty, so Validate then
        ' throws its missing-account error.
        If oAccounts Is Nothing Then Exit Sub
        Dim strItem As String

        ' The first line containing ',1,' is taken as a fallback, and any line containing
        ' '1,Accounts Receivable' overrides it, with the last such line winning. With the lines
        ' '1000,0,Cash', '1100,1,Debtors' and '1200,1,Accounts Receivable', the fallback gives
        ' 1100 and the final result is 1200.
        For Each strItem In oAccounts
            If strZenvatoAccountReceivable.Length = 0 AndAlso strItem.IndexOf(",1,") > -1 Then strZenvatoAccountReceivable = strItem.Substring(0, strItem.IndexOf(","))
            If strItem.IndexOf("1,Accounts Receivable") > -1 Then strZenvatoAccountReceivable = strItem.Substring(0, strItem.IndexOf(","))
        Next

    End Sub

    ''' <summary>
    ''' Same flow for employees. The lines feed CheckEmployeeExist.
    ''' </summary>
    Private Sub GetZenvatoEmployees()
        strEmployeeFileName = System.IO.Path.GetTempPath & "\" & Guid.NewGuid.ToString & ".csv"

        eExporter = CType(Application.CreateExporter(PeachwIEObj.peachwIEObj_Employee), VellaVan.Export)

        eExporter.ClearExportFieldList()
        eExporter.AddToExportFieldList(0)
        eExporter.SetFilename(strEmployeeFileName)
        eExporter.SetFileType(PeachwIEFileType.peachwImpExpFileTypeDelimited)
        eExporter.Export()

        oZenvatoEmployees = GetArrayFromTextFile(strEmployeeFileName)
    End Sub


    ''' <summary>
    ''' Same flow for sales tax codes. The lines feed CheckSalesTaxExist.
    ''' </summary>
    Private Sub GetZenvatoSalesTaxes()
        strSalesTaxesFileName = System.IO.Path.GetTempPath & "\" & Guid.NewGuid.ToString & ".csv"

        eExporter = CType(Application.CreateExporter(PeachwIEObj.peachwIEObj_SalesTax), VellaVan.Export)

        eExporter.ClearExportFieldList()
        eExporter.AddToExportFieldList(0)
        eExporter.SetFilename(strSalesTaxesFileName)
        eExporter.SetFileType(PeachwIEFileType.peachwImpExpFileTypeDelimited)
        eExporter.Export()

        oZenvatoSalesTaxes = GetArrayFromTextFile(strSalesTaxesFileName)
    End Sub


    ''' <summary>
    ''' Linear search. Nothing or an empty array gives False.
    ''' </summary>
    Friend Function IntegerExistsInArray(ByVal intFindMe As Integer, ByVal arrSource() As Integer) As Boolean
        If arrSource Is Nothing OrElse arrSource.Length = 0 Then Return False

        Dim intValue As Integer

        For Each intValue In arrSource
            If intFindMe = intValue Then Return True
        Next

        Return False
    End Function

    ''' <summary>
    ''' Linear, exact search. Nothing or an empty array gives False, so when a Zenvato export came
    ''' back empty, every check that uses it reports each non-empty value as missing.
    ''' </summary>
    Friend Function StringExistsInArray(ByVal strFindMe As String, ByVal arrSource() As String) As Boolean
        If arrSource Is Nothing OrElse arrSource.Length = 0 Then Return False

        Dim strValue As String

        For Each strValue In arrSource
            If strFindMe.Equals(strValue) Then Return True
        Next

        Return False
    End Function

    ''' <summary>
    ''' Reads every line of the file into an array that grows by one element per line. A file with
    ''' no lines leaves strReturn unassigned, so the result is Nothing rather than an empty array.
    ''' </summary>
    Private Function GetArrayFromTextFile(ByVal strFile As String) As String()
        Dim strReturn() As String
        Dim intCounter As Integer
        Dim sr As StreamReader = New StreamReader(strFile)
        Dim strLine As String

        intCounter = 0
        strLine = sr.ReadLine()
        Do While Not strLine Is Nothing
            ReDim Preserve strReturn(intCounter)
            strReturn(intCounter) = strLine
            intCounter += 1
            strLine = sr.ReadLine()
        Loop

        sr.Close()
        ' Each temp list file exists only between its export and this read.
        System.IO.File.Delete(strFile)
        Return strReturn
    End Function

    ''' <summary>
    ''' Logs in with the Company and Password values kept in the global property
    ''' 'InvoiceExport.XMLConfig'.
    ''' </summary>
    Private Sub InitZenvato()
        Dim eLogin As VellaVan.Login = New LoginClass
        Dim oConfigDocument As New XmlDocument
        Dim oConfigNode As XmlNode = oConfigDocument.CreateElement("XMLConfig")

        ' The stored text becomes the content of a new XMLConfig element. The './/' queries find
        ' Config elements at any depth, so stored text with its own root element works as well.
        oConfigNode.InnerXml = Session.GetGlobalProperty("InvoiceExport.XMLConfig")
        ' With no Zenvato options stored, the defaults of GetConfigXML apply.
        If oConfigNode.SelectSingleNode(".//Config[Caption='Company']") Is Nothing Then oConfigNode = GetConfigXML()

        Dim strCompany As String, strPassword As String

        ' Any failure in this block becomes the same ValidationException and the original
        ' exception is dropped. This covers a missing Password node, which makes InnerText fail,
        ' as well as a rejected login.
        Try
            strCompany = oConfigNode.SelectSingleNode(".//Config[Caption='Company']/Value").InnerText
            strPassword = oConfigNode.SelectSingleNode(".//Config[Caption='Password']/Value").InnerText
            Application = CType(eLogin.GetApplication(strCompany, strPassword), VellaVan.Application)
        Catch e As Exception
            Throw New ValidationException("Zenvato konnte nicht gestartet werden. Bitte überprüfen Sie die Einstellungen in Extras -> Optionen.")
        End Try
    End Sub

    ''' <summary>
    ''' Validates first, then writes and imports the invoices, then the receipts. Because Validate
    ''' runs first, missing customers are already imported before the output Path is checked.
    ''' </summary>
    Public Overrides Sub Export()

        Validate()

        If Not IO.Directory.Exists(Path) Then Throw New Exception("Output path does not exist.")


        Dim oSB As New StringBuilder()

        ' All selected invoices are first written to one timestamped file in Path. That file is
        ' then reloaded, and each PAW_Invoice child is copied into its own file and imported
        ' separately.
        If IdInvoices.Length > 0 Then

            oSB.Length = 0
            Dim strFilePath As String = GetOutputFileName(Path)
            ' _Result points at the combined file. When payments are exported too, the receipts
            ' block below replaces it.
            _Result = New FileInfo(strFilePath)
            oSB.Append("<PAW_Invoices xmlns:paw=""urn:schemas-zenvato-com/paw8.02-datatypes"" xmlns:xsi=""http://www.w3.org/2000/10/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2000/10/XMLSchema-datatypes"">")
            AppendInvoices(oSB)

            oSB.Append("</PAW_Invoices>")

            ' FileMode.Create overwrites any file with the same name.
            Dim sw As StreamWriter = New StreamWriter(Result.Open(FileMode.Create, FileAccess.Write, FileShare.None), Encoding)
            sw.Write(oSB)
            sw.Close()

            Dim strFileName As String
            Dim oXML As XmlDocument = New XmlDocument()

            ' Loading parses the file just written, so malformed invoice XML throws here before
            ' any invoice is imported.
            oXML.Load(strFilePath)

            For Each oInvoice As XmlNode In oXML.DocumentElement.ChildNodes

                ' GetOutputFileName only changes once per second, so the GUID keeps these
                ' per-invoice names unique. The files remain in Path after the import.
                strFileName = Path & "\" & GetOutputFileName() & "_" & Guid.NewGuid.ToString & ".xml"

                Dim sWriter As New StreamWriter(strFileName, False, Encoding)
                sWriter.Write("<PAW_Invoices xmlns:paw=""urn:schemas-zenvato-com/paw8.02-datatypes"" xmlns:xsi=""http://www.w3.org/2000/10/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2000/10/XMLSchema-datatypes"">")
                sWriter.Write(oInvoice.OuterXml)
                sWriter.Write("</PAW_Invoices>")
                sWriter.Close()

                ImportInvoices(strFileName)
            Next

        End If

        ' Receipts are written to one file and imported in a single call, with no splitting.
        If IdInvoicePayments.Length > 0 Then
            oSB.Length = 0

            Dim strFilePath As String = GetOutputFileName(Path)
            _Result = New FileInfo(strFilePath)

            oSB.Append("<PAW_Receipts xmlns:paw=""urn:schemas-zenvato-com/paw8.02-datatypes"" xmlns:xsi=""http://www.w3.org/2000/10/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2000/10/XMLSchema-datatypes"">")

            AppendInvoicePayments(oSB)

            oSB.Append("</PAW_Receipts>")
            Dim sw As StreamWriter = New StreamWriter(Result.Open(FileMode.Create, FileAccess.Write, FileShare.None), Encoding)
            sw.Write(oSB)
            sw.Close()
            ImportInvoicePayments(strFilePath)
        End If

        ' Makes the next Validate fetch customers and accounts again, so customers imported in
        ' this run are found. Employees, sales taxes and the receivables account stay cached.
        oZenvatoAddresses = Nothing
        oZenvatoAccounts = Nothing
        blnNewAddresses = False
    End Sub

    Private _Result As System.IO.FileInfo
    ''' <summary>
    ''' The last file written by Export: the receipts file when payments were exported, otherwise
    ''' the combined invoice file. It is Nothing until an export writes something.
    ''' </summary>
    Public ReadOnly Property Result() As System.IO.FileInfo
        Get
            Return _Result
        End Get
    End Property

    ''' <summary>
    ''' Builds Year_Month_Day_Hour_Minute_Second from separate Date.Now reads, with no zero padding,
    ''' so a minute of 5 is written as 5, not 05.
    ''' </summary>
    Private Function GetOutputFileName() As String
        Return Year(Date.Now) & "_" & Month(Date.Now) & _
        "_" & Day(Date.Now) & "_" & Hour(Date.Now) & _
        "_" & Minute(Date.Now) & "_" & Second(Date.Now)
    End Function

    ''' <summary>
    ''' Adds the folder and the .xml extension, and keeps the result in strOutputFileName.
    ''' </summary>
    Private Function GetOutputFileName(ByVal outputPath As String) As String
        strOutputFileName = outputPath & "\" & GetOutputFileName() & ".xml"
        Return strOutputFileName
    End Function

    Public Overrides Function ToString() As String
        Return "Zenvato"
    End Function

    ''' <summary>
    ''' Builds the invoice query, which returns one row per invoice item. SumPrice is Price × Factor
    ''' × CommitmentDays × AllowanceFactor, or 0 when any of them is NULL; for example 10 × 2 × 3 ×
    ''' 0.5 = 30.
    ''' </summary>
    Private Sub AppendInvoices(ByVal oSB As StringBuilder)
        'Get invoices
        If IdInvoices.Length = 0 Then Exit Sub

        Dim strSql As String

        ' With VAT per invoice item, VatAccount and VatFactor come from the item and its item
        ' type. Otherwise VatFactor is the invoice's own.
        If Session.PrgSet.blnVatOnInvoiceItem Then
            strSql = "SELECT VatType2InvoiceAccount2InvoiceItemType.VatAccount AS VatAccount, invoice.Idinvoice AS Idinvoice, invoiceitem.TaxFactor AS VatFactor, PaymentCondition.FirstDays, PaymentCondition.FirstPercent, PaymentCondition.NextDays, PaymentCondition.NextPercent, invoice.addressAccount, invoice.IdInvoiceType as IdInvoiceType, invoice.VatId AS VatId, invoice.Number AS Number, invoice.InvoiceDate AS InvoiceDate, Invoice.InvoiceSum, ISNULL(InvoiceItem.Price * InvoiceItem.Factor * InvoiceItem.CommitmentDays * InvoiceItem.AllowanceFactor,0) AS SumPrice, invoiceitem.Caption AS Caption, invoice.CustomNumber AS CustomNumber, VatType.Caption AS VatCaption, ISNULL(invoice.Name1, '') AS Name1, ISNULL(invoice.Name2, '') AS Name2, ISNULL(invoice.street, '') AS Street, ISNULL(invoice.zipcode, '') AS ZipCode, ISNULL(invoice.city, '') AS City, ISNULL(invoice.Country, '') AS Country, ISNULL(invoice.state, '') AS State, PaymentCondition.Caption AS PaymentCaption, [User].Surname AS SalesMan, (SELECT COUNT(*) FROM InvoiceItem WHERE InvoiceItem.IdInvoice = Invoice.IdInvoice) AS CountLines, InvoiceItem.Price, InvoiceItem.Factor, InvoiceItem.CommitmentDays, InvoiceItem.AllowanceFactor FROM Invoice LEFT OUTER JOIN PaymentCondition ON Invoice.IdPaymentCondition = PaymentCondition.IdPaymentCondition LEFT OUTER JOIN InvoiceItem ON Invoice.IdInvoice = InvoiceItem.IdInvoice LEFT OUTER JOIN VatType2InvoiceAccount ON VatType2InvoiceAccount.IdInvoiceAccount = InvoiceItem.IdInvoiceAccount AND Invoice.IdVatType = VatType2InvoiceAccount.IdVatType LEFT OUTER JOIN VatType2InvoiceAccount2InvoiceItemType ON VatType2InvoiceAccount.IdVatType2InvoiceAccount = VatType2InvoiceAccount2InvoiceItemType.IdVatType2InvoiceAccount AND InvoiceItem.IdInvoiceItemType = VatType2InvoiceAccount2InvoiceItemType.IdInvoiceItemType LEFT OUTER JOIN VatType ON Invoice.IdVatType = VatType.IdVatType LEFT OUTER JOIN [User] ON Invoice.IdUser = [User].IdUser  WHERE invoice.Idinvoice IN(" & CommaSeparatedString(IdInvoices) & ") "
        Else
            strSql = "SELECT VatType2InvoiceAccount.VatAccount AS VatAccount, invoice.Idinvoice AS Idinvoice, invoice.VatFactor, PaymentCondition.FirstDays, PaymentCondition.FirstPercent, PaymentCondition.NextDays, PaymentCondition.NextPercent, invoice.addressAccount, invoice.IdInvoiceType as IdInvoiceType, invoice.VatId AS VatId, invoice.Number AS Number, invoice.InvoiceDate AS InvoiceDate, Invoice.InvoiceSum, ISNULL(InvoiceItem.Price * InvoiceItem.Factor * InvoiceItem.CommitmentDays * InvoiceItem.AllowanceFactor,0) AS SumPrice, invoiceitem.Caption AS Caption, invoice.CustomNumber AS CustomNumber, VatType.Caption AS VatCaption, ISNULL(invoice.Name1, '') AS Name1, ISNULL(invoice.Name2, '') AS Name2, ISNULL(invoice.street, '') AS Street, ISNULL(invoice.zipcode, '') AS ZipCode, ISNULL(invoice.city, '') AS City, ISNULL(invoice.Country, '') AS Country, ISNULL(invoice.state, '') AS State, PaymentCondition.Caption AS PaymentCaption, [User].Surname AS SalesMan, (SELECT COUNT(*) FROM InvoiceItem WHERE InvoiceItem.IdInvoice = Invoice.IdInvoice) AS CountLines, InvoiceItem.Price, InvoiceItem.Factor, InvoiceItem.CommitmentDays, InvoiceItem.AllowanceFactor FROM Invoice LEFT OUTER JOIN PaymentCondition ON Invoice.IdPaymentCondition = PaymentCondition.IdPaymentCondition LEFT OUTER JOIN InvoiceItem ON Invoice.IdInvoice = InvoiceItem.IdInvoice LEFT OUTER JOIN VatType2InvoiceAccount ON VatType2InvoiceAccount.IdInvoiceAccount = InvoiceItem.IdInvoiceAccount AND Invoice.IdVatType = VatType2InvoiceAccount.IdVatType LEFT OUTER JOIN VatType ON Invoice.IdVatType = VatType.IdVatType LEFT OUTER JOIN [User] ON Invoice.IdUser = [User].IdUser  WHERE invoice.Idinvoice IN(" & CommaSeparatedString(IdInvoices) & ") "
        End If

        ' The rows of one invoice share the same Number or CustomNumber, so this sort places them
        ' next to each other, which AppendInvoiceRecords needs to open and close each invoice
        ' once.
        If Not UseCustomNumber Then
            strSql &= " ORDER BY invoice.Number"
        Else
            strSql &= " ORDER BY invoice.CustomNumber"
        End If


        AppendInvoiceRecords(oSB, strSql, RecordType.Invoice)

    End Sub

    Private Sub AppendInvoicePayments(ByVal oSB As StringBuilder)

        ' Export calls this only when IdInvoicePayments has entries.
        If IdInvoicePayments Is Nothing Then Exit Sub

        ' Amounts are negated. Only the selected payments are written. The INNER JOIN to
        ' PaymentCondition leaves out invoices without a payment condition.
        Dim strSql As String = "SELECT IdInvoicePayment, invoice.VatFactor, invoice.Idinvoice AS Idinvoice, PaymentCondition.FirstDays, PaymentCondition.FirstPercent, PaymentCondition.NextDays, PaymentCondition.NextPercent, invoice.addressAccount, invoice.IdInvoiceType AS IdInvoiceType, invoice.VatId AS VatId, invoice.addressAccount AS addressAccount, invoice.Number AS Number, InvoicePayment.AmountDate AS InvoiceDate, ISNULL(InvoicePayment.Amount, 0) * -1 AS Price, VatType.Caption AS VatCaption, invoice.Caption AS Caption, invoice.CustomNumber AS CustomNumber, InvoicePayment.IdInvoicePayment, InvoicePayment.CashAccount AS CashAccount, [User].Surname AS SalesMan FROM invoice INNER JOIN PaymentCondition ON invoice.IdPaymentCondition = PaymentCondition.IdPaymentCondition INNER JOIN InvoicePayment ON invoice.Idinvoice = InvoicePayment.Idinvoice LEFT OUTER JOIN VatType ON Invoice.IdVatType = VatType.IdVatType LEFT OUTER JOIN [User] ON Invoice.IdUser = [User].IdUser WHERE (invoice.Idinvoice IN (SELECT Idinvoice FROM InvoicePayment WHERE IdInvoicePayment IN (" & CommaSeparatedString(IdInvoicePayments) & "))) AND InvoicePayment.IdInvoicePayment IN (" & CommaSeparatedString(IdInvoicePayments) & ")"

        If Not UseCustomNumber Then
            strSql &= " ORDER BY invoice.Number"
        Else
            strSql &= " ORDER BY invoice.CustomNumber"
        End If

        AppendPaymentRecords(oSB, strSql, RecordType.Payment)

    End Sub

    ''' <summary>
    ''' Each row becomes one ZenvatoRecord that appends a complete receipt, so no grouping by
    ''' invoice is needed here.
    ''' </summary>
    Private Sub AppendPaymentRecords(ByRef oSB As StringBuilder, ByVal SQL As String, ByVal textRecordType As RecordType)
        Dim DataReader As IDataReader

        Try
            DataReader = DataService.ExecuteReader(SQL)
            While DataReader.Read
                Dim xRecord As New ZenvatoRecord(
                DataReader,
                textRecordType,
                VatFactor,
                UseCustomNumber,
                strZenvatoAccountReceivable
                )

                xRecord.AppendInvoicePayment(oSB)
            End While
        Finally
            DataReader.Close()
        End Try

    End Sub


    ''' <summary>
    ''' Groups item rows into invoices. A change of idInvoice closes the previous invoice and opens
    ''' a new one, and intCount numbers the items within each invoice from 0.
    ''' </summary>
    Private Sub AppendInvoiceRecords(ByRef oSB As StringBuilder, ByVal SQL As String, ByVal textRecordType As RecordType)
        Dim intLastId As Integer = 0
        Dim intCount As Integer
        Dim blnFirstInvoice As Boolean = True
        Dim DataReader As IDataReader

        intCount = 0

        Try
            DataReader = DataService.ExecuteReader(SQL)
            While DataReader.Read
                Dim xRecord As New ZenvatoRecord(
                DataReader,
                textRecordType,
                VatFactor,
                UseCustomNumber,
                strZenvatoAccountReceivable
                )

                ' Trace for idInvoice 5, 5, 8: row one opens invoice 5 and appends item 0; row two
                ' appends item 1; row three closes invoice 5 with AppendInvoiceEnd, resets the
                ' count, opens invoice 8 and appends item 0. The close is done through the new
                ' row's record.
                If intLastId > 0 AndAlso intLastId <> CInt(DataReader("idInvoice")) Then
                    xRecord.AppendInvoiceEnd(oSB)
                    blnFirstInvoice = False
                    intCount = 0
                End If
                If intLastId <> CInt(DataReader("idInvoice")) Then xRecord.AppendInvoice(oSB)

                xRecord.AppendInvoiceItem(oSB, intCount)
                intCount += 1

                intLastId = CInt(DataReader("idInvoice"))
            End While
        Finally
            ' The last invoice has no following row to close it, so its closing tags are written
            ' here. With no rows, intLastId stays 0 and nothing is appended.
            If intLastId > 0 Then
                oSB.Append("</SalesLines>")
                oSB.Append(Environment.NewLine)

                oSB.Append("</PAW_Invoice>")
                oSB.Append(Environment.NewLine)
            End If
            DataReader.Close()
        End Try
    End Sub


    Public Overrides ReadOnly Property Author() As String
        Get
            Return "sample company inc"
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "Zenvato Export"
        End Get
    End Property

    ''' <summary>
    ''' Used by every writer in Export, for the combined files and for each per-invoice file.
    ''' </summary>
    Public Overrides ReadOnly Property Encoding() As Encoding
        Get
            Return Text.Encoding.UTF8
        End Get
    End Property

    Public Overrides ReadOnly Property Version() As String
        Get
            Return "2.0.0.1"
        End Get
    End Property

    ''' <summary>
    ''' Describes two string settings, Company and Password, the login to Zenvato; their default
    ''' values are the sample company and its key. The string is parsed so that the caller gets
    ''' an XmlNode.
    ''' </summary>
    Public Overrides Function GetConfigXML() As System.Xml.XmlNode
        Dim oConfigSB As New System.Text.StringBuilder

        oConfigSB.Append("<XMLConfig>")
        oConfigSB.Append(Environment.NewLine)


        ' InitZenvato looks up each Value by its Caption, so the captions Company and Password
        ' must stay exactly as written here.
        oConfigSB.Append("<Config>")
        oConfigSB.Append(Environment.NewLine)

        oConfigSB.Append("<Caption>")
        oConfigSB.Append("Company")
        oConfigSB.Append("</Caption>")
        oConfigSB.Append(Environment.NewLine)

        oConfigSB.Append("<DataType>")
        oConfigSB.Append("String")
        oConfigSB.Append("</DataType>")
        oConfigSB.Append(Environment.NewLine)

        oConfigSB.Append("<Value>")
        oConfigSB.Append("Sample Company Inc")
        oConfigSB.Append("</Value>")
        oConfigSB.Append(Environment.NewLine)
        oConfigSB.Append("</Config>")


        oConfigSB.Append("<Config>")
        oConfigSB.Append(Environment.NewLine)

        oConfigSB.Append("<Caption>")
        oConfigSB.Append("Password")
        oConfigSB.Append("</Caption>")
        oConfigSB.Append(Environment.NewLine)

        oConfigSB.Append("<DataType>")
        oConfigSB.Append("String")
        oConfigSB.Append("</DataType>")
        oConfigSB.Append(Environment.NewLine)

        oConfigSB.Append("<Value>")
        oConfigSB.Append("YOUR_ZENVATO_KEY")
        oConfigSB.Append("</Value>")
        oConfigSB.Append(Environment.NewLine)
        oConfigSB.Append("</Config>")

        oConfigSB.Append(Environment.NewLine)
        oConfigSB.Append("</XMLConfig>")

        Dim oConfigXML As New XmlDocument
        oConfigXML.LoadXml(oConfigSB.ToString)
        Return oConfigXML.DocumentElement
    End Function

End Class
