Imports Interop.QBFC5
Imports rentelin.Framework.Data
Imports rentelin.melbedor.InvoiceExport.Quickbooks.QuickbooksRecord

''' <summary>
''' Checks the selected sales invoices, payments and bills against the database and against
''' QuickBooks, then sends them as QBFC requests. Export runs the steps in order: Validate, then
''' ValidatePI when bills are selected, then the folder check, then Append. Each reading loop groups
''' consecutive rows by a document id and starts a new group when that id changes. Each loop runs
''' between BeginSession and EndSession of the base class.
''' </summary>
Public Class Exporter

    Inherits ExporterBase

    ''' <summary>
    ''' Set only by Export, after validation and the folder check pass, and read through Result.
    ''' This class only creates the FileInfo; it never opens or writes the file.
    ''' </summary>
    Private _Result As System.IO.FileInfo

    ''' <summary>
    ''' Checks every selected invoice, and every invoice that owns a selected payment, before
    ''' anything is sent. The first failing check throws a ValidationException and stops the export.
    ''' </summary>
    Public Overrides Sub Validate()
        ' Holds the query first. Once the reader is open, it is reused to build the text of the
        ' tax-group and duplicate-number error messages.
        Dim sql As String
        ' Both queries differ only in where the VAT account comes from: per item type here, per
        ' invoice account in the else branch.
        If rentelin.melbedor.Settings.Session.PrgSet.blnVatOnInvoiceItem Then
            ' Every join is LEFT OUTER, so an invoice with no items, payments, address or
            ' condition still yields rows, with NULL in the joined columns. The checks below rely
            ' on DBNull tests of exactly those columns.
            sql = "select" & Environment.NewLine
            ' In this branch VatAccount comes from the per-item-type mapping. It is NULL for an
            ' item whose type has no mapping row, and that row then skips the income-account check
            ' below.
            sql &= vbTab & "InvoiceSum, VatType2InvoiceAccount2InvoiceItemType.VatAccount, InvoicePayment.IdInvoicePayment, InvoicePayment.CashAccount, " & Environment.NewLine
            ' AddressAccount is the invoice's own customer account number. Company and the contact
            ' columns come from the invoice's address, and the whole row goes to CheckCustomer.
            sql &= vbTab & "Invoice.IdInvoice, AddressAccount, PaymentCondition.Caption AS [PaymentCondition], Address.Company, Address.Firstname, Address.Surname, Address.Phone, Address.Fax, Address.PhoneMobile AS [Mobile], Address.EMail, Address.Comment AS [Notes], Salutation.Caption AS [Salutation], " & Environment.NewLine
            sql &= vbTab & "(select count(IdInvoiceItem) from InvoiceItem ii where ii.IdInvoice= IdInvoice) as InvoiceItemCount," & Environment.NewLine
            ' AccountName, PAccountName and TaxGroupName are the display names passed to
            ' CheckAccount and CheckTax, next to the account numbers and the tax type id.
            sql &= vbTab & "Invoice.CustomNumber, Invoice.Name1, Invoice.Number, InvoiceAccount.Caption AS [AccountName], InvoiceAccountP.Caption AS [PAccountName], VatType.Caption AS [TaxGroupName], VatType.IdVatType, " & Environment.NewLine
            ' MissingInvoiceAccount is 'True' when none of the invoice's items has an account
            ' mapped to the invoice's tax type. Otherwise it is NULL.
            sql &= vbTab & "(select 'True' where not exists (select IdInvoiceItem from InvoiceItem ii INNER JOIN VatType2InvoiceAccount ON VatType2InvoiceAccount.IdInvoiceAccount = ii.IdInvoiceAccount AND Invoice.IdVatType = VatType2InvoiceAccount.IdVatType where ii.IdInvoice=Invoice.IdInvoice)) as MissingInvoiceAccount" & Environment.NewLine
            sql &= "FROM" & Environment.NewLine
            sql &= vbTab & "Invoice" & Environment.NewLine
            ' Without a payment condition the row still exists. PaymentCondition is then NULL and
            ' reaches CheckPaymentCondition as DBNull.
            sql &= vbTab & "LEFT OUTER JOIN PaymentCondition ON Invoice.IdPaymentCondition = PaymentCondition.IdPaymentCondition " & Environment.NewLine
            ' Without an address, Company is NULL, so every row of that invoice fails the company
            ' check below.
            sql &= vbTab & "LEFT OUTER JOIN Address ON Invoice.IdAddress = Address.IdAddress " & Environment.NewLine
            sql &= vbTab & "LEFT OUTER JOIN Salutation ON Address.IdSalutation = Salutation.IdSalutation " & Environment.NewLine
            sql &= vbTab & "LEFT OUTER JOIN InvoiceItem ON Invoice.IdInvoice = InvoiceItem.IdInvoice " & Environment.NewLine
            ' The mapping is matched on both the item's account and the invoice's tax type. An
            ' account mapped only for another tax type leaves VatAccount NULL on that item's row.
            sql &= vbTab & "LEFT OUTER JOIN VatType2InvoiceAccount ON VatType2InvoiceAccount.IdInvoiceAccount = InvoiceItem.IdInvoiceAccount AND Invoice.IdVatType = VatType2InvoiceAccount.IdVatType " & Environment.NewLine
            sql &= vbTab & "LEFT OUTER JOIN VatType2InvoiceAccount2InvoiceItemType ON VatType2InvoiceAccount.IdVatType2InvoiceAccount = VatType2InvoiceAccount2InvoiceItemType.IdVatType2InvoiceAccount AND InvoiceItem.IdInvoiceItemType = VatType2InvoiceAccount2InvoiceItemType.IdInvoiceItemType " & Environment.NewLine
            ' VatType is reached through the mapping row, not through the invoice. TaxGroupName
            ' and IdVatType are therefore filled only on rows whose item account is mapped for the
            ' invoice's tax type.
            sql &= vbTab & "LEFT OUTER JOIN VatType ON VatType2InvoiceAccount.IdVatType = VatType.IdVatType " & Environment.NewLine
            sql &= vbTab & "LEFT OUTER JOIN InvoiceAccount ON InvoiceItem.IdInvoiceAccount = InvoiceAccount.IdInvoiceAccount " & Environment.NewLine
            ' Joining payments after items gives one row per item and payment pair: 3 items and 2
            ' payments yield 6 rows for that invoice, each run through the per-row checks. An
            ' invoice without payments keeps one row per item, with IdInvoicePayment NULL.
            sql &= vbTab & "LEFT OUTER JOIN InvoicePayment ON Invoice.IdInvoice = InvoicePayment.IdInvoice " & Environment.NewLine
            ' Only accounts with IdInvoiceAccountType = 3 supply the name of the cash account.
            sql &= vbTab & "LEFT OUTER JOIN InvoiceAccount InvoiceAccountP ON InvoicePayment.CashAccount = InvoiceAccountP.Account AND InvoiceAccountP.IdInvoiceAccountType = 3 " & Environment.NewLine
            sql &= "WHERE" & Environment.NewLine
            ' The OR brings in the invoices of selected payments, so their accounts and customers
            ' are checked even when the invoice itself is not selected.
            sql &= vbTab & "Invoice.IdInvoice IN (" & CommaSeparatedString(IdInvoices) & ") OR " & Environment.NewLine
            sql &= vbTab & "Invoice.IdInvoice IN (select " & Environment.NewLine
            sql &= vbTab & vbTab & "IdInvoice " & Environment.NewLine
            sql &= vbTab & "FROM InvoicePayment ip " & Environment.NewLine
            sql &= vbTab & "WHERE ip.IdInvoice= IdInvoice AND " & Environment.NewLine
            sql &= vbTab & "IdInvoicePayment in (" & CommaSeparatedString(IdInvoicePayments) & "))"
        Else
            ' The columns and joins match the other branch, minus the item-type mapping join.
            ' VatAccount is taken from the invoice-account mapping itself, so all items booked to
            ' one account under the invoice's tax type share it.
            sql = "select" & Environment.NewLine
            sql &= vbTab & "InvoiceSum, VatType2InvoiceAccount.VatAccount, InvoicePayment.IdInvoicePayment, InvoicePayment.CashAccount, " & Environment.NewLine
            sql &= vbTab & "Invoice.IdInvoice, AddressAccount, PaymentCondition.Caption AS [PaymentCondition], Address.Company, Address.Firstname, Address.Surname, Address.Phone, Address.Fax, Address.PhoneMobile AS [Mobile], Address.EMail, Address.Comment AS [Notes], Salutation.Caption AS [Salutation], " & Environment.NewLine
            ' InvoiceItemCount is the invoice's total number of items and is repeated on every row
            ' of that invoice. Validate(dataReader) rejects a count of 0.
            sql &= vbTab & "(select count(IdInvoiceItem) from InvoiceItem ii where ii.IdInvoice=Invoice.IdInvoice) as InvoiceItemCount," & Environment.NewLine
            sql &= vbTab & "Invoice.CustomNumber, Invoice.Name1, Invoice.Number,InvoiceAccount.Caption AS [AccountName], InvoiceAccountP.Caption AS [PAccountName], VatType.Caption AS [TaxGroupName], VatType.IdVatType, " & Environment.NewLine
            ' Computed per invoice, so it holds the same value on every row of one invoice, even
            ' though VatAccount can differ from item to item.
            sql &= vbTab & "(select 'True' where not exists (select IdInvoiceItem from InvoiceItem ii INNER JOIN VatType2InvoiceAccount ON VatType2InvoiceAccount.IdInvoiceAccount = ii.IdInvoiceAccount AND Invoice.IdVatType = VatType2InvoiceAccount.IdVatType where ii.IdInvoice=Invoice.IdInvoice)) as MissingInvoiceAccount" & Environment.NewLine
            sql &= "FROM" & Environment.NewLine
            sql &= vbTab & "Invoice" & Environment.NewLine
            sql &= vbTab & "LEFT OUTER JOIN PaymentCondition ON Invoice.IdPaymentCondition = PaymentCondition.IdPaymentCondition " & Environment.NewLine
            sql &= vbTab & "LEFT OUTER JOIN Address ON Invoice.IdAddress = Address.IdAddress " & Environment.NewLine
            sql &= vbTab & "LEFT OUTER JOIN Salutation ON Address.IdSalutation = Salutation.IdSalutation " & Environment.NewLine
            sql &= vbTab & "LEFT OUTER JOIN InvoiceItem ON Invoice.IdInvoice = InvoiceItem.IdInvoice " & Environment.NewLine
            sql &= vbTab & "LEFT OUTER JOIN VatType2InvoiceAccount ON VatType2InvoiceAccount.IdInvoiceAccount = InvoiceItem.IdInvoiceAccount AND Invoice.IdVatType = VatType2InvoiceAccount.IdVatType " & Environment.NewLine
            sql &= vbTab & "LEFT OUTER JOIN VatType ON VatType2InvoiceAccount.IdVatType = VatType.IdVatType " & Environment.NewLine
            sql &= vbTab & "LEFT OUTER JOIN InvoiceAccount ON InvoiceItem.IdInvoiceAccount = InvoiceAccount.IdInvoiceAccount " & Environment.NewLine
            sql &= vbTab & "LEFT OUTER JOIN InvoicePayment ON Invoice.IdInvoice = InvoicePayment.IdInvoice " & Environment.NewLine
            ' A payment whose cash account matches no account of type 3 keeps its row, but
            ' PAccountName is NULL.
            sql &= vbTab & "LEFT OUTER JOIN InvoiceAccount InvoiceAccountP ON InvoicePayment.CashAccount = InvoiceAccountP.Account AND InvoiceAccountP.IdInvoiceAccountType = 3 " & Environment.NewLine
            sql &= "WHERE" & Environment.NewLine
            ' Both id lists are put into the text as literal lists through CommaSeparatedString.
            ' Because they are joined by OR, a row qualifies through either list.
            sql &= vbTab & "Invoice.IdInvoice IN (" & CommaSeparatedString(IdInvoices) & ") OR " & Environment.NewLine
            sql &= vbTab & "Invoice.IdInvoice IN (select " & Environment.NewLine
            sql &= vbTab & vbTab & "IdInvoice " & Environment.NewLine
            sql &= vbTab & "FROM InvoicePayment ip " & Environment.NewLine
            sql &= vbTab & "WHERE ip.IdInvoice=Invoice.IdInvoice AND " & Environment.NewLine
            sql &= vbTab & "IdInvoicePayment in (" & CommaSeparatedString(IdInvoicePayments) & "))"
        End If

        Dim dataReader As IDataReader = Nothing

        ' previousId holds the IdInvoice of the previous row. It is 0 before the first row.
        Dim previousId As String = 0
        Try
            ' The query runs once. The rows of all selected invoices, and of invoices that own
            ' selected payments, all arrive through this one reader, which stays open while the
            ' QuickBooks checks run.
            dataReader = DataService.ExecuteReader(sql)
            ' All checks below run between BeginSession and EndSession. The Finally ends the
            ' session even when a check throws.
            BeginSession
            While (dataReader.Read())
                ' The 0 sentinel makes the first row always enter this block. After that, the
                ' block is entered once for each change of IdInvoice. If the rows of one invoice
                ' arrived in two separate runs, its per-invoice checks and its QuickBooks lookup
                ' would simply run again on the second run.
                If previousId = 0 OrElse previousId <> dataReader.Item("IdInvoice") Then

                    ' The per-invoice checks run only on the first row of each IdInvoice. The
                    ' query returns one row per item and payment combination, so the rows of one
                    ' invoice must come together.
                    Validate(dataReader)
                    'Validate Tax group
                    If (CheckTax(CInt(dataReader.Item("IdVatType")), CStr(dataReader.Item("TaxGroupName"))) < 0) Then
                        ' Only a negative CheckTax result counts as failure. The query text is no
                        ' longer needed, so the same variable now holds the message.
                        sql = "Quickbooks doesn´t support tax on itemline. " & Environment.NewLine
                        sql &= "Please make sure that all tax values on different item types are the same or 0." & Environment.NewLine
                        sql &= "melbedor -> Master Data -> Tax Types"
                        Throw New ValidationException(sql)
                    End If

                    ' An invoice number already present in QuickBooks stops the whole export, not
                    ' only this invoice.
                    Dim invoiceCount As Integer = GetInvoiceCount(dataReader.Item("Number").ToString)
                    ' Any count above 0 stops the export, and a count of 0 lets the invoice pass.
                    ' The lookup key is the Number column as text, and a NULL number becomes an
                    ' empty string through ToString.
                    If invoiceCount > 0 Then
                        sql = "The Invoice " & dataReader.Item("Number").ToString & " already exists in Quickbooks. " & Environment.NewLine
                        sql &= "Please delete the invoice in Quickbooks."
                        Throw New ValidationException(sql)
                    End If
                End If
                ' These checks run on every row, because the item and payment rows of one invoice
                ' can name different income and bank accounts.
                CheckPaymentCondition(dataReader.Item("PaymentCondition"))
                ' A customer is checked only when the invoice address has a company name.
                ' Otherwise the export stops.
                If Not dataReader.Item("Company") Is DBNull.Value Then
                    ' CheckCustomer gets the whole current row, including AddressAccount and the
                    ' contact and salutation columns that the query selects for it.
                    CheckCustomer(dataReader)
                Else
                    ' The message names the invoice by its Number column. ToString turns a NULL
                    ' number into an empty string.
                    Throw New ValidationException("The Address in the Invoice " & dataReader.Item("Number").ToString & " has got no Company Name filled out.")
                End If


                ' Accounts are checked only when present. A missing AddressAccount was already
                ' rejected on the invoice's first row.
                If dataReader.Item("VatAccount") IsNot DBNull.Value Then
                    ' Income accounts come from the item rows, so one invoice can pass several
                    ' different accounts, or the same account repeatedly, to this call. Nothing
                    ' here skips repeats.
                    CheckAccount(CStr(dataReader.Item("VatAccount")), CStr(dataReader.Item("AccountName")), ENAccountType.atIncome)
                End If

                If dataReader.Item("CashAccount") IsNot DBNull.Value Then
                    ' Bank accounts come from the payment rows. With 3 items and 1 payment, the
                    ' same cash account and name are passed here 3 times.
                    CheckAccount(CStr(dataReader.Item("CashAccount")), CStr(dataReader.Item("PAccountName")), ENAccountType.atBank)
                End If

                If dataReader.Item("AddressAccount") IsNot DBNull.Value Then
                    ' The customer account is checked as accounts receivable with an empty name,
                    ' once per row of the invoice, not once per invoice.
                    CheckAccount(CStr(dataReader.Item("AddressAccount")), "", ENAccountType.atAccountsReceivable)
                End If
                ' Stored only after all checks of the row pass. A throwing check leaves the loop
                ' before this line.
                previousId = dataReader.Item("IdInvoice")
            End While
        Finally
            ' The reader close and EndSession run whether the loop finished or a check threw.
            ' Either way, the session is ended before a ValidationException reaches Export.
            dataReader.Close()
            EndSession
        End Try
    End Sub

    ''' <summary>
    ''' Per-invoice checks, in order: zero sum, missing customer account, no items, missing custom
    ''' number (only when UseCustomNumber), unmapped VAT account, and a payment without a cash
    ''' account.
    ''' </summary>
    Public Overloads Sub Validate(ByVal dataReader As IDataReader)
        ' The checks run in a fixed order, and the first one that fails decides the error. An
        ' invoice with a zero sum and no customer account reports InvoiceSumZero. A NULL sum makes
        ' CDec throw an InvalidCastException.
        If CDec(dataReader.Item("InvoiceSum")) = 0 Then
            Throw New ValidationException(e_ValidationError.InvoiceSumZero)
        End If

        ' This check guarantees a customer account on the invoice's first row, before the per-row
        ' accounts-receivable check uses it.
        If dataReader.Item("AddressAccount") Is DBNull.Value Then
            Throw New ValidationException(e_ValidationError.AddressAccountMissing)
        End If

        ' The count comes from the correlated subquery in the query, not from the number of rows
        ' the reader returns.
        If CInt(dataReader.Item("InvoiceItemCount")) = 0 Then
            Throw New ValidationException(e_ValidationError.InvoiceItemsMissing)
        End If

        ' The custom number is required only in custom-number mode, and an empty string fails the
        ' same way as NULL.
        If UseCustomNumber Then
            If dataReader.Item("CustomNumber") Is DBNull.Value OrElse Len(CStr(dataReader.Item("CustomNumber"))) = 0 Then
                Throw New ValidationException(e_ValidationError.InvoiceCustomNumberMissing)
            End If
        End If


        ' Any non-NULL value means the query found no item of this invoice whose account is mapped
        ' to the invoice's tax type.
        If dataReader.Item("MissingInvoiceAccount") IsNot DBNull.Value Then
            Throw New ValidationException(e_ValidationError.InvoiceVatAccountMissing)
        End If

        ' This overload runs only on an invoice's first row, so only the payment on that row
        ' reaches this check. Rows without a payment skip it.
        If dataReader.Item("IdInvoicePayment") IsNot DBNull.Value Then
            ' A NULL cash account or a numeric 0 both count as missing. CDec needs CashAccount to
            ' be numeric.
            If dataReader.Item("CashAccount") Is DBNull.Value OrElse CDec(dataReader.Item("CashAccount")) = 0 Then
                Throw New ValidationException("There is a Invoice Payment without a Cash Account.")
            End If
        End If


    End Sub

    ''' <summary>
    ''' Same scheme as Validate for the bill rows of GetPurchaseInvoiceSQL, grouped by
    ''' IdPurchaseInvoice. Unlike sales invoices, a missing VAT account or vendor number stops the
    ''' export here instead of being skipped.
    ''' </summary>
    Public Overrides Sub ValidatePI()
        ' Built once. After the reader opens, the same variable is reused as the buffer for error
        ' text, as sql is in Validate.
        Dim purchaseInvoiceSQL As String = GetPurchaseInvoiceSQL
        Dim dataReader As IDataReader = Nothing

        Dim previousId As String = 0
        Dim invoiceNr As String = ""
        Try
            dataReader = DataService.ExecuteReader(purchaseInvoiceSQL)
            ' All QuickBooks lookups for every selected bill happen inside this one session.
            BeginSession()
            While (dataReader.Read())
                ' previousId holds the previous IdPurchaseInvoice. It is 0 before the first row.
                If previousId = 0 OrElse previousId <> dataReader.Item("IdPurchaseInvoice") Then

                    ' The bill-level checks run once per bill, on its first row, before the tax
                    ' group and duplicate-number checks.
                    ValidatePI(dataReader)
                    'Validate Tax group
                    If (CheckTax(CInt(dataReader.Item("IdVatType")), CStr(dataReader.Item("TaxGroupName"))) < 0) Then
                        ' A negative CheckTax result fails the bill. The query text is no longer
                        ' needed, so the variable now holds the message.
                        purchaseInvoiceSQL = "Quickbooks doesn´t support tax on itemline. " & Environment.NewLine
                        purchaseInvoiceSQL &= "Please make sure that all tax values on different item types are the same or 0." & Environment.NewLine
                        purchaseInvoiceSQL &= "melbedor -> Master Data -> Tax Types"
                        Throw New ValidationException(purchaseInvoiceSQL)
                    End If

                    ' invoiceNr is set on the first row of a bill and reused in the messages for
                    ' that bill's later rows.
                    invoiceNr = dataReader.Item("Number").ToString
                    ' Bills are looked up by DocumentNumber, which the query returns as Number,
                    ' through GetPurchaseInvoiceCount rather than the sales-invoice lookup.
                    Dim piCount As Integer = GetPurchaseInvoiceCount(invoiceNr)
                    ' Any count above 0 stops the whole export, including bills that come later in
                    ' the sort order.
                    If piCount > 0 Then
                        purchaseInvoiceSQL = "The Purchase Invoice " & invoiceNr & " already exists in Quickbooks. " & Environment.NewLine
                        purchaseInvoiceSQL &= "Please delete the invoice in Quickbooks."
                        Throw New ValidationException(purchaseInvoiceSQL)
                    End If
                End If

                ' The payment terms come from the bill's own days and discount columns. A NULL in
                ' any of them makes the conversions throw.
                CheckPaymentCondition(CInt(dataReader.Item("FirstDays")), CInt(dataReader.Item("NextDays")), Convert.ToDouble(CDec(dataReader.Item("FirstPercent"))))


                'Check Addresses and Accounts
                If Not dataReader.Item("Company") Is DBNull.Value Then
                    ' CheckVendor gets the whole row, including the contact columns and
                    ' AddressAccount, which in this query is the address's vendor number.
                    CheckVendor(dataReader)
                Else
                    ' In this query Company also supplies Name1, so a bill whose creditor address
                    ' lacks a company stops here.
                    Throw New ValidationException("The Address in the Purchase Invoice " & invoiceNr & " has got no Company Name filled out.")
                End If
                ' Each Totals row carries its own account, so this runs for every line of the
                ' bill. A line whose account has no VAT mapping stops the export instead of being
                ' skipped.
                If dataReader.Item("VatAccount") IsNot DBNull.Value Then
                    ' Bill accounts are checked as expense accounts, with the InvoiceAccount
                    ' caption as the name.
                    CheckAccount(CStr(dataReader.Item("VatAccount")), CStr(dataReader.Item("AccountName")), ENAccountType.atExpense)
                Else
                    Throw New ValidationException("Not all Accounts are filled out. Please check it in melbedor Master Data -> Accounts")
                End If
                If dataReader.Item("AddressAccount") IsNot DBNull.Value Then
                    ' The vendor number is passed as both the account number and the account name.
                    CheckAccount(CStr(dataReader.Item("AddressAccount")), CStr(dataReader.Item("AddressAccount")), ENAccountType.atAccountsPayable)
                Else
                    ' The message names the address by its company, which the check above has
                    ' already required to be present.
                    Throw New ValidationException("The Address '" & dataReader.Item("Company").ToString & "' has no Debtor- or Vendornumer. Please check it in melbedor Master Data -> Address")
                End If

                ' Updated only after every check of the row has passed.
                previousId = dataReader.Item("IdPurchaseInvoice")
            End While
        Finally
            ' Runs whether the loop ended normally or a check threw, so the session is ended
            ' before the exception leaves ValidatePI.
            dataReader.Close()
            EndSession()
        End Try
        ' Runs after the reader is closed and the session ended. A count of 0 stops the export
        ' with InvoiceItemsMissing.
        Dim itemCount As Integer = CInt(DataService.ExecuteScalar("SELECT ISNULL(COUNT(*), 0) FROM PurchaseInvoiceItem WHERE IdPurchaseInvoice IN (" & CommaSeparatedString(IdPurchaseInvoices) & ") GROUP BY IdPurchaseInvoice "))
        ' CInt turns the scalar into an Integer first. Only a value of exactly 0 fails.
        If itemCount = 0 Then
            Throw New ValidationException(e_ValidationError.InvoiceItemsMissing)
        End If
    End Sub
    ''' <summary>
    ''' The document number is required for every bill, whatever UseCustomNumber says. A missing one
    ''' is reported as InvoiceCustomNumberMissing.
    ''' </summary>
    Public Overloads Sub ValidatePI(ByVal dataReader As IDataReader)
        ' The first two checks match the sales overload, in the same order. Missing accounts and
        ' missing items are caught by the caller instead, through the per-line checks and the
        ' count query after the loop.
        If CDec(dataReader.Item("InvoiceSum")) = 0 Then
            Throw New ValidationException(e_ValidationError.InvoiceSumZero)
        End If

        If dataReader.Item("AddressAccount") Is DBNull.Value Then
            Throw New ValidationException(e_ValidationError.AddressAccountMissing)
        End If


        ' Number is the bill's DocumentNumber. An empty string fails the same way as NULL.
        If dataReader.Item("Number") Is DBNull.Value OrElse Len(CStr(dataReader.Item("Number"))) = 0 Then
            Throw New ValidationException(e_ValidationError.InvoiceCustomNumberMissing)
        End If
    End Sub

    ''' <summary>
    ''' All validation runs before Append, so a failing check sends nothing. Bills are validated
    ''' only when at least one purchase invoice was selected.
    ''' </summary>
    Public Overrides Sub Export()
        ' Sales validation always runs first, even when only bills are selected. A failure there
        ' stops bills from being validated or sent as well.
        Validate()
        ' A Nothing array and an empty array both skip bill validation.
        If Not IdPurchaseInvoices Is Nothing AndAlso IdPurchaseInvoices.Length > 0 Then
            ValidatePI()
        End If
        ' The output path must exist before anything is sent. Result is set before Append runs.
        If Not IO.Directory.Exists(Path) Then
            ' The folder error is a plain Exception, not a ValidationException.
            Throw New Exception("Output path does not exist.")
        End If
        ' Example: a Path of C:\Export at 9:05:03 gives C:\Export\ followed by year, month and day
        ' joined by underscores, then _9_5_3.txt.
        Dim outputFileName As String = GetOutputFileName(Path)
        ' Only the file name is fixed here. Constructing a FileInfo does not create the file.
        _Result = New System.IO.FileInfo(outputFileName)
        ' Append runs only after every check and the folder test have passed.
        Append()
    End Sub

    ''' <summary>
    ''' Nothing until Export has passed validation and the path check.
    ''' </summary>
    Public ReadOnly Property Result() As System.IO.FileInfo
        Get
            ' Returns the FileInfo of the last Export that got past validation. A later failed
            ' Export leaves that earlier value in place.
            Return _Result
        End Get
    End Property

    Private Function GetOutputFileName() As String
        ' Parts are not zero-padded, so 9:05:03 ends in _9_5_3. Two exports in the same second get
        ' the same name.
        Return Year(Now()) & "_" & Month(Now()) & "_" & Day(Now()) & "_" & Hour(Now()) & "_" & Minute(Now()) & "_" & Second(Now())
    End Function
    ''' <summary>
    ''' Joins the folder, a backslash, the time stamp and .txt. Export checks that the folder exists
    ''' before this is called.
    ''' </summary>
    Private Function GetOutputFileName(ByVal outputPath As String) As String
        Return outputPath & "\" & GetOutputFileName() & ".txt"
    End Function

    ''' <summary>
    ''' The name this exporter shows as its text form.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "Quickbooks"
    End Function

    ''' <summary>
    ''' Each step opens and ends its own session: invoices first, then payments, then bills. A
    ''' failure in a later step leaves the earlier steps already sent.
    ''' </summary>
    Public Sub Append()
        ' Each step has its own early return: AppendInvoices for an empty invoice list,
        ' AppendInvoicePayments when there is no payment list, and AppendPurchaseInvoices when
        ' there is no bill list.
        AppendInvoices()
        AppendInvoicePayments()
        AppendPurchaseInvoices()
    End Sub


    ''' <summary>
    ''' Picks one of two queries by the VAT-on-item setting, adds the sort order, and hands the rows
    ''' to the grouping overload, which builds one request per invoice.
    ''' </summary>
    Private Sub AppendInvoices()
        ' With no selected invoices, nothing is sent.
        If IdInvoices.Length = 0 Then
            Return
        End If

        ' Filled by one of the two branches, then extended with an ORDER BY clause.
        Dim sql As String




        ' Reads the same session flag as Validate, so both take VatAccount from the same mapping.
        ' Unlike in Validate, VatType is joined directly on the invoice's tax type, so VatCaption
        ' is filled on every row of an invoice that has one.
        If rentelin.melbedor.Settings.Session.PrgSet.blnVatOnInvoiceItem Then
            ' SumPrice is Price * Factor * CommitmentDays * AllowanceFactor, or 0 when any of them
            ' is NULL. For example, 100 * 2 * 3 * 0.9 = 540.
            sql = "SELECT VatType2InvoiceAccount2InvoiceItemType.VatAccount AS VatAccount, " & _
                                    "InvoiceAccount.Caption AS [AccountName], invoice.Idinvoice AS Idinvoice, " & _
                                    "ISNULL(InvoiceItem.TaxFactor, 0) AS VatFactor, " & _
                                    "PaymentCondition.FirstDays, PaymentCondition.FirstPercent, " & _
                                    "PaymentCondition.NextDays, PaymentCondition.NextPercent, " & _
                                    "invoice.addressAccount, invoice.IdInvoiceType as IdInvoiceType, " & _
                                    "invoice.VatId AS VatId, " & _
                                    "invoice.Number AS Number, " & _
                                    "invoice.InvoiceDate AS InvoiceDate, " & _
                                    "Invoice.InvoiceSum, ISNULL(InvoiceItem.Price * InvoiceItem.Factor * InvoiceItem.CommitmentDays * InvoiceItem.AllowanceFactor,0) AS SumPrice, " & _
                                    "invoiceitem.Caption AS Caption, " & _
                                    "invoice.CustomNumber AS CustomNumber, " & _
                                    "VatType.Caption AS VatCaption, " & _
                                    "ISNULL(invoice.Name1, '') AS Name1, " & _
                                    "ISNULL(invoice.Name2, '') AS Name2, " & _
                                    "ISNULL(invoice.street, '') AS Street, " & _
                                    "ISNULL(invoice.zipcode, '') AS ZipCode, " & _
                                    "ISNULL(invoice.city, '') AS City, " & _
                                    "ISNULL(invoice.Country, '') AS Country, " & _
                                    "ISNULL(invoice.state, '') AS State, " & _
                                    "PaymentCondition.Caption AS PaymentCaption, " & _
                                    "[User].Surname AS SalesMan, " & _
                                    "(SELECT COUNT(*) FROM InvoiceItem WHERE InvoiceItem.IdInvoice = Invoice.IdInvoice) AS CountLines, " & _
                                    "InvoiceItem.Price, " & _
                                    "InvoiceItem.Factor, " & _
                                    "InvoiceItem.CommitmentDays, " & _
                                    "InvoiceItem.AllowanceFactor, " & _
                                    "Project.Number AS Projectnumber, " & _
                                    "Project.StartDate AS ProjectStart, " & _
                                    "Project.EndDate AS ProjectEnd, " & _
                                    "SalesJob.DocumentDate AS SalesJobDate, " & _
                                    "SalesJob.Number AS SalesJobNumber " & _
                            "FROM Invoice " & _
                                    "LEFT OUTER JOIN PaymentCondition ON Invoice.IdPaymentCondition = PaymentCondition.IdPaymentCondition " & _
                                    "LEFT OUTER JOIN InvoiceItem ON Invoice.IdInvoice = InvoiceItem.IdInvoice " & _
                                    "LEFT OUTER JOIN VatType2InvoiceAccount ON VatType2InvoiceAccount.IdInvoiceAccount = InvoiceItem.IdInvoiceAccount AND Invoice.IdVatType = VatType2InvoiceAccount.IdVatType " & _
                                    "LEFT OUTER JOIN VatType2InvoiceAccount2InvoiceItemType ON VatType2InvoiceAccount.IdVatType2InvoiceAccount = VatType2InvoiceAccount2InvoiceItemType.IdVatType2InvoiceAccount AND InvoiceItem.IdInvoiceItemType = VatType2InvoiceAccount2InvoiceItemType.IdInvoiceItemType " & _
                            Environment.NewLine & "LEFT OUTER JOIN VatType ON Invoice.IdVatType = VatType.IdVatType " & _
                                    "LEFT OUTER JOIN [User] ON Invoice.IdUser = [User].IdUser  " & _
                                    "LEFT OUTER JOIN InvoiceAccount ON InvoiceItem.IdInvoiceAccount = InvoiceAccount.IdInvoiceAccount " & _
                                    "LEFT OUTER JOIN Project ON InvoiceItem.IdProject = Project.IdProject " & _
                                    "LEFT OUTER JOIN SalesJob ON InvoiceItem.IdSalesJob = SalesJob.IdSalesJob " & _
                            "WHERE invoice.Idinvoice IN(" & CommaSeparatedString(IdInvoices) & ") "
        Else
            ' The columns match the other branch. Only VatAccount differs: it comes from the
            ' invoice-account mapping, and the item-type join is left out.
            sql = "SELECT VatType2InvoiceAccount.VatAccount AS VatAccount, " & _
                                    "InvoiceAccount.Caption AS [AccountName], invoice.Idinvoice AS Idinvoice, " & _
                                    "ISNULL(InvoiceItem.TaxFactor, 0) AS VatFactor, " & _
                                    "PaymentCondition.FirstDays, PaymentCondition.FirstPercent, " & _
                                    "PaymentCondition.NextDays, PaymentCondition.NextPercent, " & _
                                    "invoice.addressAccount, invoice.IdInvoiceType as IdInvoiceType, " & _
                                    "invoice.VatId AS VatId, " & _
                                    "invoice.Number AS Number, " & _
                                    "invoice.InvoiceDate AS InvoiceDate, " & _
                                    "Invoice.InvoiceSum, ISNULL(InvoiceItem.Price * InvoiceItem.Factor * InvoiceItem.CommitmentDays * InvoiceItem.AllowanceFactor,0) AS SumPrice, " & _
                                    "invoiceitem.Caption AS Caption, " & _
                                    "invoice.CustomNumber AS CustomNumber, " & _
                                    "VatType.Caption AS VatCaption, " & _
                                    "ISNULL(invoice.Name1, '') AS Name1, " & _
                                    "ISNULL(invoice.Name2, '') AS Name2, " & _
                                    "ISNULL(invoice.street, '') AS Street, " & _
                                    "ISNULL(invoice.zipcode, '') AS ZipCode, " & _
                                    "ISNULL(invoice.city, '') AS City, " & _
                                    "ISNULL(invoice.Country, '') AS Country, " & _
                                    "ISNULL(invoice.state, '') AS State, " & _
                                    "PaymentCondition.Caption AS PaymentCaption, " & _
                                    "[User].Surname AS SalesMan, " & _
                                    "(SELECT COUNT(*) FROM InvoiceItem WHERE InvoiceItem.IdInvoice = Invoice.IdInvoice) AS CountLines, " & _
                                    "InvoiceItem.Price, " & _
                                    "InvoiceItem.Factor, " & _
                                    "InvoiceItem.CommitmentDays, " & _
                                    "InvoiceItem.AllowanceFactor, " & _
                                    "Project.Number AS Projectnumber, " & _
                                    "Project.StartDate AS ProjectStart, " & _
                                    "Project.EndDate AS ProjectEnd, " & _
                                    "SalesJob.DocumentDate AS SalesJobDate, " & _
                                    "SalesJob.Number AS SalesJobNumber  " & _
                            "FROM Invoice " & _
                                    "LEFT OUTER JOIN PaymentCondition ON Invoice.IdPaymentCondition = PaymentCondition.IdPaymentCondition " & _
                                    "LEFT OUTER JOIN InvoiceItem ON Invoice.IdInvoice = InvoiceItem.IdInvoice " & _
                                    "LEFT OUTER JOIN VatType2InvoiceAccount ON VatType2InvoiceAccount.IdInvoiceAccount = InvoiceItem.IdInvoiceAccount AND Invoice.IdVatType = VatType2InvoiceAccount.IdVatType " & _
                                    "LEFT OUTER JOIN VatType ON Invoice.IdVatType = VatType.IdVatType " & _
                                    "LEFT OUTER JOIN [User] ON Invoice.IdUser = [User].IdUser  " & _
                                    "LEFT OUTER JOIN InvoiceAccount ON InvoiceItem.IdInvoiceAccount = InvoiceAccount.IdInvoiceAccount " & _
                                    "LEFT OUTER JOIN Project ON InvoiceItem.IdProject = Project.IdProject " & _
                                    "LEFT OUTER JOIN SalesJob ON InvoiceItem.IdSalesJob = SalesJob.IdSalesJob " & _
                            "WHERE invoice.Idinvoice IN(" & CommaSeparatedString(IdInvoices) & ") "
        End If
        


        ' Sorting by the number in use keeps the rows of one invoice together for the grouping in
        ' AppendInvoices.
        If Not UseCustomNumber Then
            sql &= " ORDER BY invoice.Number"
        Else
            sql &= " ORDER BY invoice.CustomNumber"
        End If

        ' RecordType.INVOICE goes into every QuickbooksRecord built from these rows.
        AppendInvoices(sql, RecordType.INVOICE)

    End Sub

    Private Sub AppendInvoicePayments()
        ' With no payment selection, nothing is sent.
        If IdInvoicePayments Is Nothing Then
            Return
        End If

        ' Each payment is sent with its amount negated, and a NULL amount becomes 0. For example,
        ' an Amount of 250 gives a Price of -250. The INNER JOIN on PaymentCondition leaves out
        ' payments of invoices without a payment condition.
        Dim sql As String = "SELECT IdInvoicePayment, " & _
                                    "invoice.VatFactor, " & _
                                    "invoice.Idinvoice AS Idinvoice, " & _
                                    "PaymentCondition.FirstDays, PaymentCondition.FirstPercent, " & _
                                    "PaymentCondition.NextDays, PaymentCondition.NextPercent, " & _
                                    "invoice.addressAccount, invoice.IdInvoiceType AS IdInvoiceType, " & _
                                    "invoice.VatId AS VatId, " & _
                                    "invoice.addressAccount AS addressAccount, " & _
                                    "invoice.Number AS Number, " & _
                                    "InvoicePayment.AmountDate AS InvoiceDate, " & _
                                    "ISNULL(InvoicePayment.Amount, 0) * -1 AS Price, " & _
                                    "VatType.Caption AS VatCaption, " & _
                                    "invoice.Caption AS Caption, " & _
                                    "invoice.CustomNumber AS CustomNumber, " & _
                                    "InvoicePayment.IdInvoicePayment, " & _
                                    "InvoicePayment.CashAccount AS CashAccount, " & _
                                    "[User].Surname AS SalesMan, " & _
                                    "ISNULL(invoice.Name1, '') AS Name1, " & _
                                    "PaymentCondition.Caption AS PaymentCaption " & _
                            "FROM invoice " & _
                                    "INNER JOIN PaymentCondition ON invoice.IdPaymentCondition = PaymentCondition.IdPaymentCondition " & _
                                    "INNER JOIN InvoicePayment ON invoice.Idinvoice = InvoicePayment.Idinvoice " & _
                                    "LEFT OUTER JOIN VatType ON Invoice.IdVatType = VatType.IdVatType " & _
                                    "LEFT OUTER JOIN [User] ON Invoice.IdUser = [User].IdUser " & _
                            "WHERE (InvoicePayment.IdInvoicePayment IN (" & CommaSeparatedString(IdInvoicePayments) & "))"
        ' Uses the same sort rule as invoices, so payments come out in invoice-number order and
        ' the payments of one invoice stay next to each other.
        If Not UseCustomNumber Then
            sql &= " ORDER BY invoice.Number"
        Else
            sql &= " ORDER BY invoice.CustomNumber"
        End If

        AppendPayments(sql, RecordType.PAYMENT)

    End Sub

    ''' <summary>
    ''' Runs last in Append. In this class only the six-argument Initialise sets the bill list, so
    ''' bills are sent only after that overload has run.
    ''' </summary>
    Private Sub AppendPurchaseInvoices()
        ' Only Nothing is tested here; an empty array goes on to build the query.
        If IdPurchaseInvoices Is Nothing Then
            Return
        End If
        ' Uses the same query as ValidatePI, so the exported rows are exactly the validated ones.
        Dim sql As String = GetPurchaseInvoiceSQL()

        ' For each line, VatAccount and VatFactor follow the invoice.vatoninvoiceitem property,
        ' which is read in SQL. 'True' selects the item-type mapping and dbo.GetVatFactor;
        ' anything else selects the invoice-account mapping and the sum of vatarea2vattype values
        ' for the tax type. InvoiceSum is the sum of ROUND(Factor * UnitePrice, 2) over all the
        ' bill's items and is repeated on every line.
        AppendPurchaseInvoices(sql, RecordType.PURCHASEINVOICE)
    End Sub

    ''' <summary>
    ''' In Totals, an assignment whose id equals its own Link marks a split item, and the other
    ''' assignments linking to it are its parts. Each part is worth ROUND(Quantity * item total, 2),
    ''' and its quantity is scaled by the item's Factor. Example: an item with Factor 2 at 50 totals
    ''' 100, so a part with Quantity 0.25 gives 25.00 at quantity 0.5. Unlinked assignments (Link
    ''' NULL) sum ROUND(Unitprice * Quantity, 2), so 3 at 12.50 gives 37.50. UNION ALL takes its
    ''' column names from the first part, so SplitItemAssignments holds every part's line total.
    ''' </summary>
    Private Function GetPurchaseInvoiceSQL() As String
        ' Builds one row per exportable line of a bill. Totals is a UNION ALL of four parts: parts
        ' of split items, normal assignments, the unassigned rest of partly assigned items, and
        ' items with no assignment at all.
        Dim sql As String = "SELECT CASE WHEN (select CAST(Value AS NVARCHAR(10)) from properties where name = 'invoice.vatoninvoiceitem') = 'True' THEN VatType2InvoiceAccount2InvoiceItemType.VatAccount ELSE VatType2InvoiceAccount.VatAccount END AS VatAccount, " & _
                                              "PurchaseInvoice.IdPurchaseInvoice, " & _
                                              "PurchaseInvoice.IdPurchaseInvoice AS IdInvoice, " & _
                                              "Totals.IdPurchaseInvoiceItem, " & _
                                              "ROUND(Totals.SplitItemAssignments,2) AS SumPrice, " & _
                                              "Totals.AssignedSplitTotals_IdInvoiceAccount AS IdInvoiceAccount, " & _
                                              "Totals.AssignedSplitTotals_IdInvoiceItemType AS IdInvoiceItemType, " & _
                                              "Totals.IdVatType, " & _
                                              "VatType.Caption AS [TaxGroupName], " & _
                                              "VatType.Caption AS [VatCaption], " & _
                                              "CASE WHEN (select CAST(Value AS NVARCHAR(10)) from properties where name = 'invoice.vatoninvoiceitem') = 'True' THEN dbo.GetVatFactor(Totals.IdVatType, Totals.AssignedSplitTotals_IdInvoiceItemType) ELSE (SELECT SUM(vatarea2vattype.Value) FROM vatarea2vattype WHERE vatarea2vattype.IdVatType = Totals.IdVatType) END AS VatFactor, " & _
                                              "PurchaseInvoice.DocumentNumber as Number, " & _
                                              "PurchaseInvoice.CustomNumber, " & _
                                              "PurchaseInvoice.DocumentDate AS InvoiceDate, " & _
                                              "PurchaseInvoice.FirstPaymentDays AS FirstDays, " & _
                                              "PurchaseInvoice.FirstPaymentDiscount AS FirstPercent, " & _
                                              "PurchaseInvoice.SecondPaymentDays AS NextDays, " & _
                                              "PurchaseInvoice.SecondPaymentDiscount AS NextPercent, " & _
                                              "PaymentCondition.Caption AS PaymentCaption, " & _
                                              "Address.VatId, " & _
                                              "Address.Vendornumber as AddressAccount, " & _
                                              "Address.Company as Name1, " & _
                                              "Address.Company as Company, " & _
                                              "Address.Firstname, Address.Surname, Address.Phone, Address.Fax, Address.PhoneMobile AS [Mobile], Address.EMail, Address.Comment AS [Notes], Salutation.Caption AS [Salutation], " & _
                                              "4 as IdInvoiceType, " & _
                                              "InvoiceAccount.Caption AS Accountname, " & _
                                              "PurchaseInvoice.DocumentNumber as DocumentNumber, " & _
                                              "ROUND(Totals.Quantity,2) AS Quantity, " & _
                                              "ROUND(Totals.UnitPrice,2) AS Price, " & _
                                              "(SELECT SUM(ROUND(Pii.Factor * Pii.UnitePrice, 2)) FROM PurchaseInvoiceItem Pii WHERE IdPurchaseInvoice = PurchaseInvoice.IdPurchaseInvoice) AS InvoiceSum, " & _
                                              "Totals.Caption, " & _
                                              "[User].Surname AS SalesMan " & _
                                              " " & _
                                              "FROM " & _
                                              "( " & _
                                              "/*Split Item Assignments Totals*/ " & _
                                              "SELECT      PurchaseInvoiceItem.IdPurchaseInvoiceItem, " & _
                                              "AssignedSplitTotals.SplitItemAssignments, " & _
                                              "AssignedSplitTotals.IdInvoiceAccount AS AssignedSplitTotals_IdInvoiceAccount, " & _
                                              "AssignedSplitTotals.IdInvoiceItemType AS AssignedSplitTotals_IdInvoiceItemType, " & _
                                              "PurchaseInvoiceItem.IdVatType, " & _
                                              "AssignedSplitTotals.Quantity, " & _
                                              "AssignedSplitTotals.UnitPrice, " & _
                                              "AssignedSplitTotals.Caption " & _
                                              " " & _
                                              "FROM PurchaseInvoiceItem " & _
                                              "INNER JOIN " & _
                                              "( " & _
                                              "/*Total of Purchase Invoice Items That are split vs the value of all the assignments of these splits*/ " & _
                                              "SELECT      PurchaseInvoiceItem.IdPurchaseInvoiceItem, " & _
                                              "SplitTotals.SplitItemAssignments, SplitTotals.IdInvoiceAccount, SplitTotals.IdInvoiceItemType, " & _
                                              "SplitTotals.Quantity, " & _
                                              "SplitTotals.UnitPrice, " & _
                                              "SplitTotals.Caption " & _
                                              "FROM PurchaseInvoiceItemAssignment INNER JOIN PurchaseInvoiceItem ON PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItem = PurchaseInvoiceItem.IdPurchaseInvoiceItem " & _
                                              "LEFT OUTER JOIN " & _
                                              "( " & _
                                              "/*For each split item, find out the total of its assigned parts*/ " & _
                                              "SELECT      PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink, " & _
                                              "SUM(ROUND(Quantity * SplitItemTotals.ItemTotal,2)) AS SplitItemAssignments, " & _
                                              "IdInvoiceAccount, IdInvoiceItemType, " & _
                                              "Quantity * SplitItemTotals.Factor AS Quantity, " & _
                                              "SplitItemTotals.Uniteprice AS UnitPrice, " & _
                                              "SplitItemTotals.Caption AS Caption " & _
                                              "FROM PurchaseInvoiceItemAssignment LEFT OUTER JOIN " & _
                                              "( " & _
                                              "SELECT      (Uniteprice * Factor) AS ItemTotal, T2.IdPurchaseInvoiceItemAssignment, T1.Factor, T1.Uniteprice, T1.Caption " & _
                                              "FROM  PurchaseInvoiceItem T1 INNER JOIN PurchaseInvoiceItemAssignment T2 " & _
                                              "ON T1.IdPurchaseInvoiceItem = T2.IdPurchaseInvoiceItem " & _
                                              ") AS SplitItemTotals ON SplitItemTotals.IdPurchaseInvoiceItemAssignment = PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink " & _
                                              " " & _
                                              "WHERE PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink IN " & _
                                              "(/*All Circular references*/ " & _
                                              "SELECT IdPurchaseInvoiceItemAssignment " & _
                                              "FROM PurchaseInvoiceItemAssignment " & _
                                              "WHERE (IdPurchaseInvoiceItemAssignment = IdPurchaseInvoiceItemAssignmentLink) " & _
                                              ") AND PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignment <> PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink " & _
                                              "GROUP BY PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink, IdInvoiceAccount, IdInvoiceItemType, (Quantity * SplitItemTotals.Factor), Uniteprice, SplitItemTotals.Caption " & _
                                              ") AS SplitTotals ON SplitTotals.IdPurchaseInvoiceItemAssignmentLink = PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink " & _
                                              "WHERE (PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignment = PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink) " & _
                                              ") AS AssignedSplitTotals ON AssignedSplitTotals.IdPurchaseInvoiceItem = PurchaseInvoiceItem.IdPurchaseInvoiceItem " & _
                                              " " & _
                                              "UNION ALL " & _
                                              " " & _
                                              "/*Normal Item Assignments Totals*/ " & _
                                              "SELECT      PurchaseInvoiceItem.IdPurchaseInvoiceItem, " & _
                                              "AssignedTotals.Total, " & _
                                              "AssignedTotals.IdInvoiceAccount AS AssignedTotals_IdInvoiceAccount, " & _
                                              "AssignedTotals.IdInvoiceItemType AS AssignedTotals_IdInvoiceItemType, " & _
                                              "PurchaseInvoiceItem.IdVatType, " & _
                                              "AssignedTotals.Quantity, " & _
                                              "AssignedTotals.UnitPrice, " & _
                                              "AssignedTotals.Caption " & _
                                              " " & _
                                              "FROM PurchaseInvoiceItem INNER JOIN " & _
                                              "( " & _
                                              "SELECT IdPurchaseInvoiceItem, SUM(ROUND(Unitprice * Quantity,2)) AS Total, PurchaseInvoiceItemAssignment.IdInvoiceAccount, PurchaseInvoiceItemAssignment.IdInvoiceItemType, " & _
                                              "Quantity, UnitPrice, Caption " & _
                                              "FROM dbo.PurchaseInvoiceItemAssignment " & _
                                              "WHERE IdPurchaseInvoiceItemAssignmentLink IS NULL " & _
                                              "GROUP BY IdPurchaseInvoiceItem, PurchaseInvoiceItemAssignment.IdInvoiceAccount, PurchaseInvoiceItemAssignment.IdInvoiceItemType, Quantity, UnitPrice, Caption " & _
                                              ") AS AssignedTotals ON AssignedTotals.IdPurchaseInvoiceItem = PurchaseInvoiceItem.IdPurchaseInvoiceItem " & _
                                              " " & _
                                              "UNION ALL " & _
                                              " " & _
                                              "/*Unassigned Totals AND Partial Unassigned Totals*/ " & _
                                              "SELECT      PurchaseInvoiceItem.IdPurchaseInvoiceItem, " & _
                                              "(Factor * Uniteprice) - AssignedTotals.AssignedTotal AS UnassignedTotal, " & _
                                              "PurchaseInvoiceItem.IdInvoiceAccount, " & _
                                              "PurchaseInvoiceItem.IdInvoiceItemType, " & _
                                              "PurchaseInvoiceItem.IdVatType, " & _
                                              "1 AS Quantity, " & _
                                              "(Factor * Uniteprice) - AssignedTotals.AssignedTotal AS UnitPrice, " & _
                                              "PurchaseInvoiceItem.Caption AS Caption " & _
                                              " " & _
                                              "FROM PurchaseInvoiceItem LEFT OUTER JOIN " & _
                                              "( " & _
                                              "SELECT X.IdPurchaseInvoiceItem, SUM(ROUND(X.Total,2)) AS AssignedTotal " & _
                                              "FROM " & _
                                              "( " & _
                                              "/*Split Item Assignments Totals*/ " & _
                                              "SELECT      PurchaseInvoiceItem.IdPurchaseInvoiceItem AS IdPurchaseInvoiceItem, " & _
                                              "AssignedSplitTotals.SplitItemAssignments AS Total, " & _
                                              "AssignedSplitTotals.IdInvoiceAccount AS AssignedSplitTotals_IdInvoiceAccount, " & _
                                              "AssignedSplitTotals.IdInvoiceItemType AS AssignedSplitTotals_IdInvoiceItemType, " & _
                                              "PurchaseInvoiceItem.IdVatType, " & _
                                              "AssignedSplitTotals.Quantity, " & _
                                              "AssignedSplitTotals.UnitPrice, " & _
                                              "AssignedSplitTotals.Caption " & _
                                              " " & _
                                              "FROM PurchaseInvoiceItem " & _
                                              "INNER JOIN " & _
                                              "( " & _
                                              "/*Total of Purchase Invoice Items That are split vs the value of all the assignments of these splits*/ " & _
                                              "SELECT      PurchaseInvoiceItem.IdPurchaseInvoiceItem, " & _
                                              "SplitTotals.SplitItemAssignments, " & _
                                              "SplitTotals.IdInvoiceAccount, " & _
                                              "SplitTotals.IdInvoiceItemType, " & _
                                              "SplitTotals.Quantity, " & _
                                              "SplitTotals.UnitPrice, " & _
                                              "SplitTotals.Caption " & _
                                              "FROM PurchaseInvoiceItemAssignment INNER JOIN PurchaseInvoiceItem ON PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItem = PurchaseInvoiceItem.IdPurchaseInvoiceItem " & _
                                              "LEFT OUTER JOIN " & _
                                              "( " & _
                                              "/*For each split item, find out the total of its assigned parts*/ " & _
                                              "SELECT      PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink, " & _
                                              "SUM(ROUND(Quantity * SplitItemTotals.ItemTotal,2)) AS SplitItemAssignments, " & _
                                              "IdInvoiceAccount, IdInvoiceItemType, " & _
                                              "(SplitItemTotals.Factor * Quantity) AS Quantity, " & _
                                              "SplitItemTotals.Uniteprice AS UnitPrice, " & _
                                              "SplitItemTotals.Caption AS Caption " & _
                                              "FROM PurchaseInvoiceItemAssignment LEFT OUTER JOIN " & _
                                              "( " & _
                                              "SELECT      (Uniteprice * Factor) AS ItemTotal, T2.IdPurchaseInvoiceItemAssignment, T1.Factor, T1.Uniteprice, T1.Caption " & _
                                              "FROM  PurchaseInvoiceItem T1 INNER JOIN PurchaseInvoiceItemAssignment T2 " & _
                                              "ON T1.IdPurchaseInvoiceItem = T2.IdPurchaseInvoiceItem " & _
                                              ") AS SplitItemTotals ON SplitItemTotals.IdPurchaseInvoiceItemAssignment = PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink " & _
                                              " " & _
                                              "WHERE PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink IN " & _
                                              "(/*All Circular references*/ " & _
                                              "SELECT IdPurchaseInvoiceItemAssignment " & _
                                              "FROM PurchaseInvoiceItemAssignment " & _
                                              "WHERE (IdPurchaseInvoiceItemAssignment = IdPurchaseInvoiceItemAssignmentLink) " & _
                                              ") AND PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignment <> PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink " & _
                                              "GROUP BY PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink, IdInvoiceAccount, IdInvoiceItemType, " & _
                                              "(SplitItemTotals.Factor * Quantity), SplitItemTotals.Uniteprice, SplitItemTotals.Caption " & _
                                              ") AS SplitTotals ON SplitTotals.IdPurchaseInvoiceItemAssignmentLink = PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink " & _
                                              "WHERE (PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignment = PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItemAssignmentLink) " & _
                                              ") AS AssignedSplitTotals ON AssignedSplitTotals.IdPurchaseInvoiceItem = PurchaseInvoiceItem.IdPurchaseInvoiceItem " & _
                                              " " & _
                                              "UNION ALL " & _
                                              " " & _
                                              "/*Normal Item Assignments Totals*/ " & _
                                              "SELECT      PurchaseInvoiceItem.IdPurchaseInvoiceItem AS IdPurchaseInvoiceItem, " & _
                                              "AssignedTotals.Total AS Total, " & _
                                              "AssignedTotals.IdInvoiceAccount AS AssignedTotals_IdInvoiceAccount, " & _
                                              "AssignedTotals.IdInvoiceItemType AS AssignedTotals_IdInvoiceItemType, " & _
                                              "PurchaseInvoiceItem.IdVatType, " & _
                                              "AssignedTotals.Quantity AS Quantity, " & _
                                              "AssignedTotals.Unitprice AS UnitPrice, " & _
                                              "AssignedTotals.Caption AS Caption " & _
                                              " " & _
                                              "FROM PurchaseInvoiceItem INNER JOIN " & _
                                              "( " & _
                                              "SELECT IdPurchaseInvoiceItem, SUM(ROUND(Unitprice * Quantity,2)) AS Total, PurchaseInvoiceItemAssignment.IdInvoiceAccount, " & _
                                              "PurchaseInvoiceItemAssignment.IdInvoiceItemType, Quantity, Unitprice, Caption " & _
                                              "FROM dbo.PurchaseInvoiceItemAssignment " & _
                                              "WHERE IdPurchaseInvoiceItemAssignmentLink IS NULL " & _
                                              "GROUP BY IdPurchaseInvoiceItem, PurchaseInvoiceItemAssignment.IdInvoiceAccount, PurchaseInvoiceItemAssignment.IdInvoiceItemType, Quantity, Unitprice, Caption " & _
                                              ") AS AssignedTotals ON AssignedTotals.IdPurchaseInvoiceItem = PurchaseInvoiceItem.IdPurchaseInvoiceItem " & _
                                              ") AS X " & _
                                              "GROUP BY X.IdPurchaseInvoiceItem " & _
                                              ") AS AssignedTotals ON AssignedTotals.IdPurchaseInvoiceItem = PurchaseInvoiceItem.IdPurchaseInvoiceItem " & _
                                              "WHERE ((Factor * Uniteprice) - AssignedTotals.AssignedTotal) <> 0 " & _
                                              " " & _
                                              "UNION ALL " & _
                                              " " & _
                                              "/*Completely Unassigned Lines*/ " & _
                                              "SELECT      PurchaseInvoiceItem.IdPurchaseInvoiceItem, " & _
                                              "(Factor * Uniteprice) AS Total, " & _
                                              "PurchaseInvoiceItem.IdInvoiceAccount, " & _
                                              "PurchaseInvoiceItem.IdInvoiceItemType, " & _
                                              "PurchaseInvoiceItem.IdVatType, " & _
                                              "PurchaseInvoiceItem.Factor AS Quantity, " & _
                                              "PurchaseInvoiceItem.UnitePrice AS UnitPrice, " & _
                                              "PurchaseInvoiceItem.Caption AS Caption " & _
                                              "FROM PurchaseInvoiceItem " & _
                                              "WHERE NOT EXISTS " & _
                                              "(SELECT IdPurchaseInvoiceItem " & _
                                              "FROM PurchaseInvoiceItemAssignment " & _
                                              "WHERE PurchaseInvoiceItemAssignment.IdPurchaseInvoiceItem = PurchaseInvoiceItem.IdPurchaseInvoiceItem ) " & _
                                              ") AS Totals " & _
                                              " " & _
                                              "INNER JOIN PurchaseInvoiceItem ON PurchaseInvoiceItem.IdPurchaseInvoiceItem = Totals.IdPurchaseInvoiceItem " & _
                                              "INNER JOIN PurchaseInvoice ON PurchaseInvoice.IdPurchaseInvoice = PurchaseInvoiceItem.IdPurchaseInvoice " & _
                                              "LEFT OUTER JOIN Address ON PurchaseInvoice.IdAddressCreditor = Address.IdAddress " & _
                                              "LEFT OUTER JOIN Salutation ON Address.IdSalutation = Salutation.IdSalutation " & _
                                              "LEFT OUTER JOIN VatType2InvoiceAccount ON VatType2InvoiceAccount.IdInvoiceAccount = Totals.AssignedSplitTotals_IdInvoiceAccount AND Totals.IdVatType = VatType2InvoiceAccount.IdVatType LEFT OUTER JOIN VatType2InvoiceAccount2InvoiceItemType ON VatType2InvoiceAccount.IdVatType2InvoiceAccount = VatType2InvoiceAccount2InvoiceItemType.IdVatType2InvoiceAccount AND Totals.AssignedSplitTotals_IdInvoiceItemType = VatType2InvoiceAccount2InvoiceItemType.IdInvoiceItemType LEFT OUTER JOIN VatType ON Totals.IdVatType = VatType.IdVatType " & _
                                              "LEFT OUTER JOIN PaymentCondition ON Address.IdPaymentCondition = PaymentCondition.IdPaymentCondition " & _
                                              "LEFT OUTER JOIN [User] ON PurchaseInvoice.IdUserArranger = [User].IdUser " & _
                                              "LEFT OUTER JOIN InvoiceAccount ON Totals.AssignedSplitTotals_IdInvoiceAccount = InvoiceAccount.IdInvoiceAccount " & _
                                              " " & _
                                              "WHERE Totals.SplitItemAssignments IS NOT NULL AND Totals.SplitItemAssignments > 0 " & _
                                              " AND PurchaseInvoice.IdPurchaseInvoice IN (" & CommaSeparatedString(IdPurchaseInvoices) & ")"

        ' Sorting by document number keeps the rows of one bill together for the grouping by
        ' IdPurchaseInvoice.
        sql &= " ORDER BY PurchaseInvoice.DocumentNumber"
        ' The unassigned part subtracts both kinds of assigned totals from Factor * Uniteprice and
        ' emits the rest as quantity 1: an item of 100 with 60 assigned gives one line of 1 at 40.
        ' Items with no assignment get NULL there and fail its <> 0 test. They return through the
        ' last part at full Factor and price. The outer filter keeps only lines above 0, so zero
        ' and negative rests are not exported.
        Return sql

    End Function

    ''' <summary>
    ''' Appends the invoices.
    ''' </summary>
    ''' <param name="SQL">The SQL.</param>
    ''' <param name="textRecordType">Type of the text record.</param>
    Private Sub AppendInvoices(ByVal SQL As String, ByVal textRecordType As RecordType)
        ' Sends one invoice per IdInvoice, with one line per item row. A new IInvoiceAdd starts
        ' whenever IdInvoice changes, so all rows of one invoice must arrive together.
        Dim dataReader As IDataReader = Nothing
        Dim done As Boolean
        ' 0 marks that no row has been read yet. The same value gates the final DoRequest.
        Dim previousId As Integer = 0

        Try
            dataReader = DataService.ExecuteReader(SQL)
            BeginSession()

            ' Declared outside the loop so that the request started on an invoice's first row also
            ' receives the item rows that follow.
            Dim InvoiceAdd As IInvoiceAdd = Nothing
            While (dataReader.Read())
                ' A new record per row carries the row's values, along with the export-wide
                ' VatFactor and UseCustomNumber.
                Dim record As New QuickbooksRecord(dataReader, textRecordType, VatFactor, UseCustomNumber)
                ' previousId is 0 only before the first row, so the first row always starts an
                ' invoice.
                If previousId = 0 OrElse previousId <> CInt(dataReader.Item("IdInvoice")) Then
                    ' The request returned by AddInvoice is kept until the next change of
                    ' IdInvoice.
                    InvoiceAdd = record.AddInvoice
                End If
                ' Every row, the first included, adds one item line to the current invoice
                ' request.
                record.AddInvoiceItem(InvoiceAdd)
                ' Read as Integer. The WHERE clause on Idinvoice means the value is never NULL in
                ' these rows.
                previousId = CInt(dataReader.Item("IdInvoice"))
            End While
        Catch ex As Exception
            ' Rethrows with the original stack trace. The Finally below still runs before the
            ' exception leaves the method.
            Throw
        Finally
            ' This runs in Finally, so it also runs when a row throws midway. Requests built
            ' before the failure are still sent if at least one row was read. With no rows,
            ' nothing is sent.
            If previousId > 0 AndAlso done = False Then DoRequest()
            dataReader.Close()
            ' DoRequest is called before the reader closes and before EndSession, while the
            ' session opened above is still active.
            EndSession()
        End Try

    End Sub

    ''' <summary>
    ''' Appends the payments.
    ''' </summary>
    ''' <param name="SQL">The SQL.</param>
    ''' <param name="textRecordType">Type of the text record.</param>
    Private Sub AppendPayments(ByVal SQL As String, ByVal textRecordType As RecordType)
        Dim dataReader As IDataReader = Nothing
        Dim done As Boolean
        ' Set once any payment row is read, so DoRequest runs only when there is something to
        ' send. Each row is its own payment, with no grouping.
        Dim paymentRead As Boolean = False

        Try
            dataReader = DataService.ExecuteReader(SQL)
            BeginSession()
            While (dataReader.Read())
                ' Each row gets its own record. Unlike AddInvoice and AddBill, AddPayment's result
                ' is not kept for later rows.
                Dim record As New QuickbooksRecord(dataReader, textRecordType, VatFactor, UseCustomNumber)
                record.AddPayment()
                paymentRead = True
            End While
        Catch ex As Exception
            Throw
        Finally
            If paymentRead AndAlso done = False Then DoRequest()
            ' Closed after DoRequest and before EndSession, the same order as for invoices.
            dataReader.Close()
            EndSession()
        End Try
    End Sub

    ''' <summary>
    ''' Appends the purchase invoices.
    ''' </summary>
    ''' <param name="SQL">The SQL.</param>
    ''' <param name="textRecordType">Type of the text record.</param>
    Private Sub AppendPurchaseInvoices(ByVal SQL As String, ByVal textRecordType As RecordType)
        ' Sends one bill per IdPurchaseInvoice, with one line per Totals row. A new IBillAdd
        ' starts whenever the id changes.
        Dim dataReader As IDataReader = Nothing
        Dim done As Boolean
        ' 0 marks that no row has been read yet. It also decides whether DoRequest runs at the
        ' end.
        Dim previousId As Integer = 0

        Try
            dataReader = DataService.ExecuteReader(SQL)
            BeginSession()
            ' Kept across rows so that all lines of one bill go into the request started on its
            ' first row.
            Dim billAdd As IBillAdd = Nothing
            While (dataReader.Read())
                Dim record As New QuickbooksRecord(dataReader, textRecordType, VatFactor, UseCustomNumber)
                If previousId = 0 OrElse previousId <> CInt(dataReader.Item("IdPurchaseInvoice")) Then
                    ' A change of IdPurchaseInvoice starts a new bill request from the current
                    ' row's header columns: vendor, date, terms and number.
                    billAdd = record.AddBill
                End If
                ' Each Totals row becomes one line on the current bill, whichever union part
                ' produced it.
                record.AddPurchaseInvoiceItem(billAdd)
                previousId = CInt(dataReader.Item("IdPurchaseInvoice"))
            End While
        Catch ex As Exception
            Throw
        Finally
            ' DoRequest runs only if at least one row was read, including when a row threw midway
            ' through the loop.
            If previousId > 0 AndAlso done = False Then DoRequest()
            dataReader.Close()
            EndSession()
        End Try
    End Sub

    Public Overrides ReadOnly Property Author() As String
        Get
            Return "rentelin software gmbh"
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "Quickbooks Buchungsexport"
        End Get
    End Property

    Public Overrides ReadOnly Property Encoding() As System.Text.Encoding
        Get
            ' UTF-8 is reported as this exporter's encoding.
            Return System.Text.Encoding.UTF8
        End Get
    End Property

    Public Overrides ReadOnly Property Version() As String
        Get
            Return "4.0.1.5"
        End Get
    End Property

    Public Overrides Function GetConfigXML() As System.Xml.XmlNode
        ' No configuration node is offered, so callers get Nothing.
        Return Nothing
    End Function

    ''' <summary>
    ''' This overload does not set IdPurchaseInvoices. Bills are then handled only if it was set
    ''' elsewhere.
    ''' </summary>
    Public Overrides Sub Initialise(ByVal idInvoices() As Integer, ByVal idInvoicePayments() As Integer, ByVal vatFactor As Decimal, ByVal useCustomNumber As Boolean, ByVal path As String)
        Me.IdInvoices = idInvoices
        Me.IdInvoicePayments = idInvoicePayments
        Me.VatFactor = vatFactor
        Me.UseCustomNumber = useCustomNumber
        ' Export uses Path for the existence check and for the output file name.
        Me.Path = path
    End Sub

    ''' <summary>
    ''' Sets every selection, bills included. Export validates bills only when this list is
    ''' non-empty, and AppendPurchaseInvoices only tests it for Nothing.
    ''' </summary>
    Public Overrides Sub Initialise(ByVal idInvoices() As Integer, ByVal idInvoicePayments() As Integer, ByVal idPurchaseInvoices() As Integer, ByVal vatFactor As Decimal, ByVal useCustomNumber As Boolean, ByVal path As String)
        Me.IdInvoices = idInvoices
        Me.IdInvoicePayments = idInvoicePayments
        Me.IdPurchaseInvoices = idPurchaseInvoices
        Me.VatFactor = vatFactor
        Me.UseCustomNumber = useCustomNumber
        Me.Path = path
    End Sub
End Class
